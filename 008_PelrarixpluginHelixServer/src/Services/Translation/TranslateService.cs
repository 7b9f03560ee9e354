/*
 * Looks up translated strings in the embedded resource set named after this class's namespace plus
 * ".helix" in the same assembly. Keys are lowercased before lookup, so resources must use
 * lowercase names. The language overload resolves the language to a CultureInfo. It falls back to
 * the current-culture lookup when the language is blank or unrecognised. Lookups that throw are
 * logged and return an empty string, while ResourceManager returns null for a key it does not
 * have.
 */
using System;
using System.Globalization;
using System.Resources;
using Pelrarix.Common.Extensions;

namespace Pelrarix.plugin.HelixServer.Services.Translation
{
    public class TranslateService : ITranslateService
    {
        private readonly NLog.Logger _logger;
        private readonly ResourceManager _resourceManager;

        public TranslateService(NLog.Logger logger)
        {
            _logger = logger;
            _resourceManager = new ResourceManager(GetType().Namespace + ".helix", GetType().Assembly);
        }
        /// <summary>
        /// Without a culture argument, ResourceManager uses the current UI culture.
        /// </summary>
        public string getString(string key)
        {
            if (key.IsNullOrWhiteSpace())
                return string.Empty;

            try
            {
                return _resourceManager.GetString(key.ToLowerInvariant());
            }
            catch (Exception e)
            {
                _logger.Error(e, string.Format("Error translating {0}", key));
            }

            return string.Empty;
        }

        public string getString(string key, string language)
        {
            if (language.IsNullOrWhiteSpace())
                return getString(key);
            CultureInfo cul = null;
            try
            {
                // GetCultureInfo throws for names it does not recognise. Catching it leaves cul
                // null, so the default lookup is used.
                cul = CultureInfo.GetCultureInfo(language);
            }
            catch (Exception)
            {
            }

            if (cul == null)
                return getString(key);

            try
            {
                // ResourceManager falls back through parent cultures to the neutral resources. For
                // example, "es-MX" tries es-MX, then es, then neutral.
                return _resourceManager.GetString(key.ToLowerInvariant(), CultureInfo.GetCultureInfo(language));
            }
            catch (Exception e)
            {
                _logger.Error(e, string.Format("Error translating {0}", key));
            }

            return string.Empty;
        }
    }
}
