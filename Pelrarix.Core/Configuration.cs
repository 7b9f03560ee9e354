using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml.Linq;
using NLog;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.Core.Configuration
{
    public interface IConfigFileProvider
    {
        string ApiKey { get; }
        string DBAdminUser { get; }
        string DBAdminPassword { get; }
        string PostgresDBHost { get; }
        string PostgresDBName { get; }
        string PostgresDBUser { get; }
        string PostgresDBPassword { get; }
        string MainDBName { get; }
        string Helix6DB { get; }
        string Helix6BaseUrl { get; }
        string SQLServerDataSource { get; }
        bool SQLServerIntegratedSecurity { get; }
        string SQLServerUserId { get; }
        string SQLServerPassword { get; }
        string SQLServerInitialCatalog { get; }
        void SetValue(string key, object value);
    }

    /// <summary>
    /// The settings file config.xml in the data folder: one element per key under &lt;Config&gt;. A key that is
    /// missing is written with its default when first read.
    /// </summary>
    public class ConfigFileProvider : IConfigFileProvider, IHandle<ApplicationStartedEvent>, IExecute<ResetApiKeyCommand>
    {
        private static readonly object FileLock = new object();
        private readonly string _file;

        public ConfigFileProvider(IAppFolderInfo appFolderInfo)
        {
            _file = Path.Combine(appFolderInfo.AppDataFolder, "config.xml");
        }

        public string ApiKey { get { return GetValue("ApiKey", Guid.NewGuid().ToString("N")); } }
        public string DBAdminUser { get { return GetValue("DBAdminUser", "postgres"); } }
        public string DBAdminPassword { get { return GetValue("DBAdminPassword", "postgres"); } }
        public string PostgresDBHost { get { return GetValue("PostgresDBHost", "localhost"); } }
        public string PostgresDBName { get { return GetValue("PostgresDBName", "Helix6"); } }
        public string PostgresDBUser { get { return GetValue("PostgresDBUser", "helix6"); } }
        public string PostgresDBPassword { get { return GetValue("PostgresDBPassword", "helix6"); } }
        public string MainDBName { get { return GetValue("MainDBName", "Pelrarix"); } }
        public string Helix6DB { get { return GetValue("Helix6DB", ""); } }
        public string Helix6BaseUrl { get { return GetValue("Helix6BaseUrl", "http://127.0.0.1:8080/helix6"); } }
        public string SQLServerDataSource { get { return GetValue("SQLServerDataSource", "localhost"); } }
        public bool SQLServerIntegratedSecurity { get { return bool.Parse(GetValue("SQLServerIntegratedSecurity", false)); } }
        public string SQLServerUserId { get { return GetValue("SQLServerUserId", ""); } }
        public string SQLServerPassword { get { return GetValue("SQLServerPassword", ""); } }
        public string SQLServerInitialCatalog { get { return GetValue("SQLServerInitialCatalog", "Helix6"); } }

        public string GetValue(string key, object defaultValue)
        {
            lock (FileLock)
            {
                var value = Load().Element(key)?.Value;
                if (value != null) return value;
                SetValue(key, defaultValue);
                return defaultValue.ToString();
            }
        }

        public void SetValue(string key, object value)
        {
            lock (FileLock)
            {
                var document = Load();
                document.SetElementValue(key, value.ToString());
                Directory.CreateDirectory(Path.GetDirectoryName(_file));
                document.Save(_file);
            }
        }

        /// <summary>Writes every key that the file does not hold yet, with its default.</summary>
        public void Handle(ApplicationStartedEvent message)
        {
            foreach (var property in typeof(IConfigFileProvider).GetProperties()) property.GetValue(this);
        }

        public void Execute(ResetApiKeyCommand message, CancellationToken cancellationToken)
        {
            SetValue("ApiKey", Guid.NewGuid().ToString("N"));
        }

        private XElement Load()
        {
            return File.Exists(_file) ? XElement.Load(_file) : new XElement("Config");
        }
    }

    public class ResetApiKeyCommand : Command
    {
    }

    public class Config : ModelBase
    {
        public string Key { get; set; }
        public string Value { get; set; }
    }

    public interface IConfigBaseService
    {
        void SaveConfigDictionary(Dictionary<string, object> configValues);
        bool IsDefined(string key);
    }

    public interface IConfigService
    {
        string GetValue(string key, object defaultValue, bool persist = false);
    }

    /// <summary>Settings kept in the core database's Config table (keys in lower case).</summary>
    public class ConfigService : IConfigService
    {
        private readonly IConfigRepository _repository;

        public ConfigService(IConfigRepository repository)
        {
            _repository = repository;
        }

        /// <summary>The stored value, else the default (stored too when persist is set).</summary>
        public string GetValue(string key, object defaultValue, bool persist = false)
        {
            key = key.ToLowerInvariant();
            var stored = _repository.Get(key);
            if (!string.IsNullOrEmpty(stored?.Value)) return stored.Value;
            if (persist) _repository.Upsert(key, defaultValue.ToString());
            return defaultValue.ToString();
        }
    }

    public interface IConfigRepository : IBasicRepository<Config>
    {
        Config Get(string key);
        Config Upsert(string key, string value);
    }

    public class ConfigRepository : BasicRepository<Config>, IConfigRepository
    {
        public ConfigRepository(IMainDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        public Config Get(string key)
        {
            return Query.Where(c => c.Key == key).ToList().SingleOrDefault();
        }

        public Config Upsert(string key, string value)
        {
            var existing = Get(key);
            if (existing == null) return Insert(new Config { Key = key, Value = value });
            existing.Value = value;
            return Update(existing);
        }
    }
}
