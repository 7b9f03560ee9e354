/*
 * Looks up a translated string by key, either with no language given or for a named language.
 */
namespace Pelrarix.plugin.HelixServer.Services.Translation
{
    public interface ITranslateService
    {
        string getString(string key);

        string getString(string key, string language);
    }
}
