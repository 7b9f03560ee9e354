/*
 * Decides which database backend the plugin uses and builds connection-string builders for it. The
 * constructor settles the choice once: SQL Server when Helix6DB says so, Postgres when it says so
 * or when a test login succeeds, otherwise SQLite. TryPostgres resolves admin credentials from
 * config and then from startup arguments, and writes working ones back to config.
 * GlobalConnectionBuilder gives an admin login to the server itself, which is used to create the
 * database. Helix6ConnectionBuilder points at the plugin's own database. Both build a fresh object
 * on each read from current config values.
 */
using System;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using NLog;
using Npgsql;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Licensing;
using Pelrarix.Core.Configuration;

namespace Pelrarix.plugin.HelixServer.Datastore
{
	public class ConnectionBuilderFactory : IHelix6ConnectionBuilderFactory
    {
        private readonly IConfigFileProvider _configFileProvider;
		private readonly IStartupContext _sc;

		protected enum DatabaseType
	    {
			SQLServer, Postgres, SQLite
	    }

		private DatabaseType _dbType;
		private readonly IAppFolderInfo _folderInfo;

		public bool TryPostgres()
		{
			// Blank config values fall back to "postgres" for both user and password.
			var dbAdminUser = _configFileProvider.DBAdminUser.IsNullOrWhiteSpace() ? "postgres" : _configFileProvider.DBAdminUser;
			var dbAdminPassword = _configFileProvider.DBAdminPassword.IsNullOrWhiteSpace() ? "postgres" : _configFileProvider.DBAdminPassword;
			var dbHost = _configFileProvider.PostgresDBHost;
			// Startup arguments dbuser, dbpass and dbhost override whatever config held.
			if (_sc.Args.ContainsKey("dbuser")) dbAdminUser = _sc.Args["dbuser"];
			if (_sc.Args.ContainsKey("dbpass")) dbAdminPassword = _sc.Args["dbpass"];
			if (_sc.Args.ContainsKey("dbhost")) dbHost = _sc.Args["dbhost"];

			// Connects to the built-in "postgres" database, which exists on a stock server even
			// before the plugin's own database is created.
			var connectionTest = new NpgsqlConnectionStringBuilder
			{
				Host = dbHost,
				Username = dbAdminUser,
				Password = dbAdminPassword,
				Database = "postgres",
			};
			using (var testconn = new NpgsqlConnection(connectionTest.ConnectionString))
			{
				try
				{
					testconn.Open();
					testconn.Close();
					// Credentials are saved only after a successful open, so later
					// GlobalConnectionBuilder reads use the values that worked.
					_configFileProvider.SetValue("DBAdminUser", dbAdminUser);
					_configFileProvider.SetValue("DBAdminPassword", dbAdminPassword);
					_configFileProvider.SetValue("PostgresDBHost", dbHost);
				}
				catch (Exception)
				{
					// Any failure, whether an unreachable host or a bad login, counts as Postgres
					// being unavailable.
					return false;
				}
			}
			return true;
		}

        private readonly string HELIX6_DB = "helix6.db";
       
        public ConnectionBuilderFactory(IStartupContext sc,  ILicenseChecker licenseChecker, IAppFolderInfo folderInfo, IConfigFileProvider configFileProvider)
        {
            _configFileProvider = configFileProvider;
			_folderInfo = folderInfo;
	        _sc = sc;

			_dbType = DatabaseType.SQLite;
			// "sqlserver" short-circuits past TryPostgres and lands in the else-if. "postgres" is
			// taken without a test. Any other value, including empty, runs TryPostgres and picks
			// Postgres on success or stays SQLite.
			if ("postgres".Equals(_configFileProvider.Helix6DB, StringComparison.InvariantCultureIgnoreCase) || (!"sqlserver".Equals(_configFileProvider.Helix6DB, StringComparison.InvariantCultureIgnoreCase) && TryPostgres()))
			{
				_dbType = DatabaseType.Postgres;
			}
			else if ("sqlserver".Equals(_configFileProvider.Helix6DB, StringComparison.InvariantCultureIgnoreCase))
			{
				_dbType = DatabaseType.SQLServer;
			}
        }

        private DbConnectionStringBuilder GetConnectionBuilder(string dbPath)
        {
			// SQLite reads a negative CacheSize as KiB, so -10000 is about 10 MB. macOS uses
			// Truncate journaling and other systems use WAL. BusyTimeout waits 1000 ms on a locked
			// file.
			var builder = new SQLiteConnectionStringBuilder
            {
                DataSource = dbPath,
                CacheSize = -10000, //-10Mb
                DateTimeKind = DateTimeKind.Utc,
				JournalMode = OsInfo.IsOsx ? SQLiteJournalModeEnum.Truncate : SQLiteJournalModeEnum.Wal,
                Pooling = true,
                Version = 3,
                BusyTimeout = 1000
	        };

	        if (OsInfo.IsOsx)
	        {
		        // The extra full-fsync setting applies on macOS only.
		        builder.Add("Full FSync", true);
	        }
	        return builder;
        }

	    public DbConnectionStringBuilder GlobalConnectionBuilder
	    {
			get
			{
				var dbAdminUser = _configFileProvider.DBAdminUser;
				var dbAdminPassword = _configFileProvider.DBAdminPassword;

				// Without both admin credentials there is no admin login at all, whatever the
				// backend.
				if (string.IsNullOrWhiteSpace(dbAdminUser) || string.IsNullOrWhiteSpace(dbAdminPassword))
					return null;
				switch (_dbType)
				{
					case DatabaseType.SQLite:
						// SQLite is a local file, so there is no server to administer.
						return null;
					case DatabaseType.Postgres:
						return  new NpgsqlConnectionStringBuilder
					{
						Host = _configFileProvider.PostgresDBHost,
						Username = dbAdminUser,
						Password = dbAdminPassword,
						Database = "postgres",
					};
					case DatabaseType.SQLServer:
						// No InitialCatalog is set, so the login lands in the server's default
						// database, where CREATE DATABASE can run.
						return new System.Data.SqlClient.SqlConnectionStringBuilder
						{
							DataSource = _configFileProvider.SQLServerDataSource,
							IntegratedSecurity = _configFileProvider.SQLServerIntegratedSecurity,
							UserID = dbAdminUser,
							Password = dbAdminPassword,
						};
				}

				return null;
			}
	    }
	    public DbConnectionStringBuilder Helix6ConnectionBuilder
	    {
			get
			{
				switch (_dbType)
				{
					case DatabaseType.SQLServer:
						return new System.Data.SqlClient.SqlConnectionStringBuilder
						{
							DataSource = _configFileProvider.SQLServerDataSource,
							IntegratedSecurity = _configFileProvider.SQLServerIntegratedSecurity,
							UserID = _configFileProvider.SQLServerUserId,
							Password = _configFileProvider.SQLServerPassword,
							InitialCatalog = _configFileProvider.SQLServerInitialCatalog,
						};
					case DatabaseType.SQLite:
						// The SQLite file lives in the app data folder as helix6.db.
						return GetConnectionBuilder(Path.Combine(_folderInfo.AppDataFolder, HELIX6_DB));
					case DatabaseType.Postgres:
						// Uses the application credentials rather than the admin ones. Pooling is
						// off, and Npgsql auto-prepares up to 20 statements per connection.
						return new NpgsqlConnectionStringBuilder
					{
						Host = _configFileProvider.PostgresDBHost,
						Database = _configFileProvider.PostgresDBName,
						Username = _configFileProvider.PostgresDBUser,
						Password = _configFileProvider.PostgresDBPassword,
						ApplicationName = "Helix Server",
						Pooling = false,
						MaxAutoPrepare = 20,
					};
				}

			    // Reached only if _dbType held a value outside the enum.
			    return null;
			}
		}
	}
}
