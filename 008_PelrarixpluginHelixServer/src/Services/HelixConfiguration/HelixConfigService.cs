/*
 * Exposes the server's settings as typed properties backed by string key/value rows in the
 * configuration repository, read through a shared in-memory cache. Most getters go through
 * GetValue, which lowercases the key, loads the cache from the repository when it is empty, and
 * falls back to a default, optionally writing that default back. Every write ends in the string
 * SetValue, which upserts the row and drops the cache so the next read reloads all rows.
 * SaveConfigDictionary applies bulk changes by reflecting over the properties to learn which keys
 * exist and their current values, then publishes HelixConfigSavedEvent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using NLog;
using Pelrarix.Common;
using Pelrarix.Common.EnsureThat;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.HelixConfiguration
{
    public class HelixConfigService : IHelixConfigService
    {
        private readonly IHelixConfigRepository _repository;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;

        /// <summary>
        /// Static, so every instance shares it: lowercase key to raw stored string. The constructor
        /// replaces it with an empty dictionary, discarding whatever any instance had cached.
        /// </summary>
        private static Dictionary<string, string> _cache;
        private readonly IConfigFileProvider _configFile;
        private readonly ICommandQueueManager _commandQueue;


        public bool EncryptLists
        {
            // persist is true, so when the row is missing or empty this read writes the default
            // "False" to the database and clears the cache.
            get { return GetValueBoolean("EncryptLists", false, true); }
            set { SetValue("EncryptLists", value); }
        }
        public string EncryptPassword
        {
            // There is no setter, but SaveConfigDictionary can still write this key, because
            // AllWithDefaults lists every readable property; the default is returned without being
            // persisted.
            get { return GetValue("EncryptPassword", "ENCRYPT_PASSWORD_PLACEHOLDER", false); }
        }

        #region General config properties: the plate detection settings and distance for comparison in the blacklist watchmen

        public int BlacklistLevenshteinDistance
        {
            // No default given, so an unset value reads as 0; GetValueInt never persists its
            // default.
            get { return GetValueInt("BlacklistLevenshteinDistance"); }
            set { SetValue("BlacklistLevenshteinDistance", value); }
        }
        public string ImagePath
        {
            get { return GetValue("ImagePath", string.Empty, true); }
            set { SetValue("ImagePath", value); }
        }
        public bool SavePlateImages
        {
            get { return GetValueBoolean("SavePlateImages", false, true); }
            set { SetValue("SavePlateImages", value); }
        }
        public int SecondsBetweenAlerts
        {
            get { return GetValueInt("SecondsBetweenAlerts"); }
            set { SetValue("SecondsBetweenAlerts", value); }
        }
        public string ServerApiKey
        {
            // Read from the config file provider, not the repository; AllWithDefaults skips it, so
            // it is neither listed nor saved through the dictionary.
            get { return _configFile.ApiKey; }
        }


        public int MaximumLoginTries
        {
            // GetValueInt has no persist option, so defaults such as 3 here are returned but never
            // written; the row stays absent until a value is set.
            get { return GetValueInt("MaximumLoginTries", 3); }
            set { SetValue("MaximumLoginTries", value); }
        }
        public int AuditDaysLimit
        {
            get { return GetValueInt("AuditDaysLimit", 7); }
            set { SetValue("AuditDaysLimit", value); }
        }
        public int AutoLogoutTimer
        {
            get { return GetValueInt("AutoLogoutTimer", 5); }
            set { SetValue("AutoLogoutTimer", value); }
        }
        public bool AuditAllUsers
        {
            // Default true, written to the database on first read when the row is absent or empty.
            get { return GetValueBoolean("AuditAllUsers", true, true); }
            set { SetValue("AuditAllUsers", value); }
        }
        public int DisableTime
        {
            get { return GetValueInt("DisableTime", 5); }
            set { SetValue("DisableTime", value); }
        }
        public int ImageDaysLimit
        {
            get { return GetValueInt("ImageDaysLimit"); }
            set { SetValue("ImageDaysLimit", value); }
        }

        #endregion //general settings

        #region Email Configuration

        public bool SendEmailAlerts
        {
            get { return GetValueBoolean("SendEmailAlerts", false, true); }
            set { SetValue("SendEmailAlerts", value); }
        }
        public bool SmtpEnableSsl
        {
            get { return GetValueBoolean("SmtpEnableSsl", false, true); }
            set { SetValue("SmtpEnableSsl", value); }
        }
        public int SmtpPort
        {
            get
            {
                // The default follows the SSL flag: with SmtpEnableSsl true an unset port reads as
                // 587, otherwise as 25; a stored port overrides both.
                int defaultValue = SmtpEnableSsl ? 587 : 25;
                return GetValueInt("SmtpPort", defaultValue);
            }
            set { SetValue("SmtpPort", value); }
        }
        public string SmtpHost
        {
            get { return GetValue("SmtpHost", string.Empty, true); }
            set
            {
                // A null host is stored as an empty string; since GetValue treats empty as unset,
                // the next read returns the default empty string and writes it again.
                if (value == null)
                {
                    SetValue("SmtpHost", string.Empty);
                }
                else
                {
                    SetValue("SmtpHost", value);
                }
            }
        }


        public int SmtpTimeout
        {
            get { return GetValueInt("SmtpTimeout", 100); }
            set
            {
                // Zero and negative values are replaced, e.g. setting -5 stores "100"; the check
                // lives only in this setter, not in SaveConfigDictionary.
                if (value <= 0)
                {
                    value = 100; // default value if below range
                }
                SetValue("SmtpTimeout", value);
            }
        }
        public bool SmtpUseDefaultCredentials
        {
            get { return GetValueBoolean("SmtpUseDefaultCredentials", false, true); }
            set { SetValue("SmtpUseDefaultCredentials", value); }
        }
        public string SmtpPassword
        {
            get { return GetValue("SmtpPassword", string.Empty, true); }
            set { SetValue("SmtpPassword", value); }
        }
        public string SmtpUsername
        {
            get { return GetValue("SmtpUsername", string.Empty, true); }
            set { SetValue("SmtpUsername", value); }
        }
        public string AlertEmailFromAddress
        {
            get { return GetValue("AlertEmailFromAddress", "username@server.com", true); }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("AlertEmailFromAddress", value);
            }
        }
        public string AlertEmailFromName
        {
            get { return GetValue("AlertEmailFromName", "Helix-6", true); }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("AlertEmailFromName", value);
            }
        }

        #endregion

        #region Email Templates

        public string BlacklistAlertEmailSubject
        {
            get
            {
                // The $...$ tokens are kept as plain text here; this service only stores and
                // returns the template.
                return GetValue("BlacklistAlertEmailSubject",
                    "Helix-6 Blacklist alert $platenumber$ - $zone$", true);
            }
            set
            {
                // Same as the other templates: null becomes empty, and an empty stored template
                // reads back as the default, which is then persisted.
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("BlacklistAlertEmailSubject", value);

            }
        }
        public string BlacklistAlertEmailBody
        {
            get
            {
                return GetValue("BlacklistAlertEmailBody",
                    "Blacklist plate $platenumber$ detected by camera $cameraname$ in zone $zone$ at $timestamp$.\n\rHitcount $hitcount$", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("BlacklistAlertEmailBody", value);

            }
        }

        public string SpeedAlertEmailSubject
        {
            get { return GetValue("SpeedAlertEmailSubject", "Helix-6 Speed alert $platenumber$ - $zone$", true); }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("SpeedAlertEmailSubject", value);

            }
        }
        public string SpeedAlertEmailBody
        {
            get
            {
                return GetValue("SpeedAlertEmailBody",
                    "Plate $platenumber$ detected by camera $cameraname$ in zone $zone$ at $timestamp$.\n\rSpeed $speed$", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("SpeedAlertEmailBody", value);

            }
        }

        public string ProwlingAlertEmailSubject
        {
            get
            {
                return GetValue("ProwlingAlertEmailSubject",
                    "Helix-6 Prowling alert $platenumber$ - $zone$", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("ProwlingAlertEmailSubject", value);

            }
        }
        public string ProwlingAlertEmailBody
        {
            get
            {
                return GetValue("ProwlingAlertEmailBody",
                    "Prowling plate $platenumber$ detected by camera $cameraname$ in zone $zone$ at $timestamp$.\n\rCount $count$", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("ProwlingAlertEmailBody", value);

            }
        }

        public string KamikazeAlertEmailSubject
        {
            get
            {
                return GetValue("KamikazeAlertEmailSubject",
                    "Helix-6 Kamikaze alert $platenumber$ - $zone$", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("KamikazeAlertEmailSubject", value);

            }
        }
        public string KamikazeAlertEmailBody
        {
            get
            {
                return GetValue("KamikazeAlertEmailBody",
                    "Kamikaze plate $platenumber$ detected by camera $cameraname$ in zone $zone$ at $timestamp$.", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("KamikazeAlertEmailBody", value);

            }
        }

        public string TimeInZoneAlertEmailSubject
        {
            get
            {
                return GetValue("TimeInZoneAlertEmailSubject",
                    "Helix-6 Time in zone alert $platenumber$ - $timestamp$ - $zone$", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("TimeInZoneAlertEmailSubject", value);

            }
        }
        public string TimeInZoneAlertEmailBody
        {
            get
            {
                return GetValue("TimeInZoneAlertEmailBody",
                    "Plate $platenumber$ detected by camera $cameraname$ in zone $zone$ at $timestamp$.", true);
            }
            set
            {
                if (value == null)
                {
                    value = string.Empty;
                }
                SetValue("TimeInZoneAlertEmailBody", value);

            }
        }


        public bool AlertEmailHasOcrImage
        {
            // No persist flag, so the true default is returned but not written to the table.
            get { return GetValueBoolean("AlertEmailHasOcrImage", true); }
            set { SetValue("AlertEmailHasOcrImage", value); }
        }
        public bool AlertEmailHasEnvImages
        {
            get { return GetValueBoolean("AlertEmailHasEnvImages"); }
            set { SetValue("AlertEmailHasEnvImages", value); }
        }

        #endregion //Email templates

        #region Server options
        public bool ProcessLocalPlateRead
        {
            // Default true, returned without being persisted.
            get { return GetValueBoolean("ProcessLocalPlateRead", true); }
            set { SetValue("ProcessLocalPlateRead", value); }
        }
        public bool ResetApiKey
        {
            get { return false; } // always return false because the actual logic is done when the value is set
            set
            {
                // Only true does anything: each true assignment queues a further
                // ResetApiKeyCommand, and false is ignored.
                if (value)
                {
                    _commandQueue.Push(new ResetApiKeyCommand());
                }
            }
        }
        #endregion


        public int PlateDaysLimit
        {
            get { return GetValueInt("PlateDaysLimit", 0); }
            set { SetValue("PlateDaysLimit", value); }
        }

        public int TimeInZonePlateDistance
        {
            get { return GetValueInt("TimeInZonePlateDistance", 0); }
            set { SetValue("TimeInZonePlateDistance", value); }
        }

        public int PasswordExpirationDays
        {
            get { return GetValueInt("PasswordExpirationDays", 0); }
            set { SetValue("PasswordExpirationDays", value); }
        }

        public long TimeInPlateList
        {
            // Declared long but read through GetValueInt, so a stored value beyond the int range
            // makes Convert.ToInt32 throw OverflowException; the long setter goes through
            // SetValue(object).
            get { return GetValueInt("TimeInPlateList", 24); }
            set { SetValue("TimeInPlateList", value); }
        }

        public int AforoDaysLimit
        {
            get { return GetValueInt("AforoDaysLimit", 365); }
            set { SetValue("AforoDaysLimit", value); }
        }


        public HelixConfigService(IHelixConfigRepository repository, IConfigFileProvider configFile,
            IEventAggregator eventAggregator, ICommandQueueManager commandQueue, Logger logger)
        {
            _repository = repository;
            _eventAggregator = eventAggregator;
            _logger = logger;
            _configFile = configFile;
            _commandQueue = commandQueue;
            // Resets the shared static cache, so the first read after construction reloads every
            // row from the repository.
            _cache = new Dictionary<string, string>();
        }

        /// <summary>
        /// Builds a case-insensitive map of property name to current value by calling each public
        /// property getter through reflection; getters that persist defaults write them to the
        /// database as a side effect.
        /// </summary>
        private Dictionary<string, object> AllWithDefaults()
        {
            var result =
                new Dictionary<string, object>(StringComparer.InvariantCultureIgnoreCase);

            // reflection, oh boy
            var props = GetType().GetProperties();
            foreach (var prop in props)
            {
                // The getter runs before the name check, so the ResetApiKey and ServerApiKey
                // getters still execute even though their values are dropped.
                var val = prop.GetValue(this, null);
                // get rid of the API key and reset API key in the default config
                if (prop.Name.Equals("ServerApiKey", StringComparison.InvariantCultureIgnoreCase)
                    || prop.Name.Equals("ResetApiKey", StringComparison.InvariantCultureIgnoreCase))
                {
                    continue;
                }

                // The case-insensitive comparer lets SaveConfigDictionary match caller keys in any
                // case against these property names.
                result.Add(prop.Name, val);
            }

            return result;
        }

        /// <summary>
        /// Use dictionary to save the configuration
        /// </summary>
        /// <param name="configValues">Dictionary (with key->value) containing the values we are to save</param>
        /// <remarks>
        ///1. Compares the parameter configValues against the current values dictionary
        ///1.a Uses the current values to know what keys are valid; discards the rest
        ///1.b Once known a key is valid, if the value differs from the current one
        ///    then we save the parameter.value
        /// </remarks> 
        public void SaveConfigDictionary(Dictionary<string, object> configValues)
        {
            // the current values dictionary will allow us to know if one of the given key is valid and what its value is.
            var defaults = AllWithDefaults();

            // foreach key/value pair received for saving...
            foreach (var config in configValues)
            {
                // see if parameter key exists in the configuration system
                object storedValue;
                // Unknown keys leave storedValue null; known keys never do, because every listed
                // getter returns a string built from ToString, a bool, an int or a long.
                defaults.TryGetValue(config.Key, out storedValue);
                if (storedValue == null)
                {
                    // a reset of the API key is requested through its key set to true
                    if (config.Key.Equals("ResetApiKey", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // ResetApiKey is left out of the defaults, so it is handled here;
                        // Convert.ToBoolean accepts true or "true"/"True" but throws
                        // FormatException on other text.
                        ResetApiKey = Convert.ToBoolean(config.Value);
                    }
                    continue; // invalid configuration key (ignore)
                }

                // the parameter key is valid! 
                // save parameter value only if it differs from the current value 
                if (!Convert.ToString(config.Value).Equals(storedValue.ToString()))
                {
                    // The check is an ordinal string comparison: a stored bool reads as "True", so
                    // an incoming "true" differs and is written, and still parses later. The write
                    // uses config.Key, which SetValue lowercases to the same key the getter reads,
                    // because every stored property uses its own name as key. It bypasses the
                    // property setters, so the SmtpTimeout check and null handling are skipped; a
                    // null value arrives as "" through Convert.ToString.
                    SetValue(config.Key, Convert.ToString(config.Value));
                }
            }

            // publish event so that everyone know the config has been changed
            _eventAggregator.PublishEvent(new HelixConfigSavedEvent());
        }


        public bool IsDefined(string key)
        {
            // Queries the repository directly rather than the cache; the key is lowercased to
            // match stored keys, and a null key throws NullReferenceException.
            return _repository.Get(key.ToLower()) != null;
        }

        private string GetValue(string key)
        {
            return GetValue(key, string.Empty);
        }

        private bool GetValueBoolean(string key, bool defaultValue = false, bool persist = false)
        {
            // Convert.ToBoolean parses "True"/"False" in any case; any other stored text throws
            // FormatException.
            return Convert.ToBoolean(GetValue(key, defaultValue, persist));
        }

        private int GetValueInt(string key, int defaultValue = 0)
        {
            // Stored text that is not an integer throws FormatException; the default is never
            // persisted from here.
            return Convert.ToInt32(GetValue(key, defaultValue));
        }

        private T GetValueEnum<T>(string key, T defaultValue)
        {
            // Parsing ignores case, so the lowercased names written by the enum SetValue overload
            // parse back.
            return (T)Enum.Parse(typeof(T), GetValue(key, defaultValue), true);
        }

        private string GetValue(string key, object defaultValue, bool persist = false)
        {
            // Lowercasing matches the keys in the cache, which EnsureCache also lowercases, making
            // lookups independent of the caller's casing.
            key = key.ToLowerInvariant();

            Ensure.That(key, () => key).IsNotNullOrWhiteSpace();

            var cache = EnsureCache();
            string dbValue;

            // An empty stored value counts as unset, so it falls through to the default.
            if (cache.TryGetValue(key, out dbValue)
                && dbValue != null && !string.IsNullOrEmpty(dbValue))
            {
                return dbValue;
            }

            _logger.Trace("Using default config value for '{0}' defaultValue:'{1}'", key, defaultValue);
            if (persist)
            {
                // Writing the default clears the cache, so the next read reloads all rows from the
                // repository.
                SetValue(key, defaultValue.ToString());
            }
            // The boxed default is turned into text, e.g. false becomes "False" and 7 becomes "7",
            // which the typed getters convert back.
            return defaultValue.ToString();
        }

        private void SetValue(string key, object value)
        {
            key = key.ToLowerInvariant();

            Ensure.That(key, () => key).IsNotNullOrWhiteSpace();

            EnsureCache();

            // value.ToString() is a string, so this resolves to the string overload that does the
            // actual upsert.
            SetValue(key, value.ToString());
        }

        private void SetValue(string key, bool value)
        {
            SetValue(key, value.ToString());
        }

        private void SetValue(string key, int value)
        {
            SetValue(key, value.ToString());
        }

        private void SetValue(string key, Enum value)
        {
            // Enum names are stored lowercased; GetValueEnum parses them with ignoreCase true.
            SetValue(key, value.ToString().ToLower());
        }

        private void SetValue(string key, string value)
        {
            key = key.ToLowerInvariant();

            _logger.Trace("Writing Setting to database. Key:'{0}' Value:'{1}'", key, value);

            // Updates the existing row for this key or inserts a new one.
            _repository.Upsert(key, value);

            ClearCache(); // this will force ensure cache the next time
        }

        #region Cache stuff

        /// <summary>The cached settings, loaded when empty; the caller reads the one returned, which a clear cannot empty.</summary>
        private Dictionary<string, string> EnsureCache()
        {
            lock (_cache)
            {
                var cache = _cache;
                if (!cache.Any())
                {
                    // Keys are lowercased; rows whose keys differ only in case would make
                    // ToDictionary throw ArgumentException. An empty table leaves the cache empty,
                    // so every read reloads from the repository.
                    _cache = cache = _repository.All().ToDictionary(c => c.Key.ToLower(), c => c.Value);
                }
                return cache;
            }
        }

        private static void ClearCache()
        {
            lock (_cache)
            {
                // Assigning a new dictionary instead of calling Clear leaves readers holding the
                // old one unaffected; the next EnsureCache finds the new one empty and reloads.
                _cache = new Dictionary<string, string>();
            }
        }

        #endregion //Cache stuff
    }
}
