/*
 * Contract exposing the path of a temporary folder as a string.
 */
namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
	public interface IResourceExporter
	{
		string GetTempFolder();
	}
}
