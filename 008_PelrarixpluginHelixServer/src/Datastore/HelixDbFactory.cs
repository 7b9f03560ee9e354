/*
 * On plugin load, maps tables and provisions the plugin database on Postgres or SQL Server when
 * needed. It then opens that database through the core IDbFactory with automatic migration and
 * registers it as IHelixDatabase. Each creation method returns at once when its backend is not the
 * selected one, because casting the builders to that backend's type gives null. It also returns
 * when admin credentials are missing and the global builder is null. Creation errors are logged
 * and swallowed, so they do not stop startup. Identifiers and the password pass through the three
 * helpers before being formatted into SQL text.
 */
using System;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;
using NLog;
using Npgsql;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.HelixServer.Datastore
{
    public class HelixDbFactory : IHandle<PluginLoadedEvent>
    {
        private readonly IHelix6ConnectionBuilderFactory _connectionFactory;
        private readonly Logger _logger;
        private readonly IConfigFileProvider _configFileProvider;

        public HelixDbFactory(IHelix6ConnectionBuilderFactory connectionFactory, IConfigFileProvider configFileProvider, Logger logger)
        {
            _logger = logger;
            _connectionFactory = connectionFactory;
            _configFileProvider = configFileProvider;
        }

        /// <summary>
        /// Wraps in brackets and doubles any closing bracket, so a]b becomes [a]]b]; null becomes
        /// [].
        /// </summary>
        private static string QuoteSqlServerIdentifier(string name)
        {
            return "[" + (name ?? string.Empty).Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Wraps in double quotes and doubles any embedded ones, so my"db becomes "my""db"; null
        /// becomes "".
        /// </summary>
        private static string QuotePostgresIdentifier(string name)
        {
            return "\"" + (name ?? string.Empty).Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// Only doubles single quotes, so O'Brien becomes O''Brien; the caller supplies the
        /// surrounding quotes.
        /// </summary>
        private static string EscapePostgresLiteral(string value)
        {
            return (value ?? string.Empty).Replace("'", "''");
        }

	    private void CreateSQLServerDatabase()
	    {
			var conn = _connectionFactory.GlobalConnectionBuilder;

			// A non-SQL Server backend yields a different builder type, and the cast gives null.
			var dbConn = _connectionFactory.Helix6ConnectionBuilder as SqlConnectionStringBuilder;
			if (conn == null || dbConn == null)
				return;

		    _logger.Info("Creating default DB");
		    IDatabase database = new SQLServerDatabase("Helix6-Global", () => new Marr.Data.DataMapper(System.Data.SqlClient.SqlClientFactory.Instance, conn.ConnectionString) { SqlMode = Marr.Data.SqlModes.Text });
		    try
		    {
                database.GetDataMapper().ExecuteNonQuery(string.Format("CREATE DATABASE {0}", QuoteSqlServerIdentifier(dbConn.InitialCatalog)), 30);
                var sqlconnection = conn as SqlConnectionStringBuilder;
                sqlconnection["Database"] = dbConn.InitialCatalog;
                database = new SQLServerDatabase("Helix6-Global", () => new Marr.Data.DataMapper(System.Data.SqlClient.SqlClientFactory.Instance, sqlconnection.ConnectionString) { SqlMode = Marr.Data.SqlModes.Text });
		    }
            catch(SqlException)
            { 
                // CREATE DATABASE on an existing name raises SqlException, which is logged at Info
                // rather than Error.
                _logger.Info("Creation of database {0} failed.", dbConn.InitialCatalog);
            }
            catch (Exception ee)
            {
                _logger.Error(ee, "Database creation failed.");
            }
	    }
        private void CreatePostgresDatabase()
		{
			// Admin login to the "postgres" maintenance database, used for the user, database and
			// server-wide statements.
			var conn = _connectionFactory.GlobalConnectionBuilder as NpgsqlConnectionStringBuilder;
			var dbConn = _connectionFactory.Helix6ConnectionBuilder as NpgsqlConnectionStringBuilder;
			if (conn == null || dbConn == null)
				return;
			_logger.Info("Creating default DB");
			IDatabase database = new PostgresDatabase("Helix6-Global", () => new Marr.Data.DataMapper(Npgsql.NpgsqlFactory.Instance, conn.ConnectionString) { SqlMode = Marr.Data.SqlModes.Text });
			// The getter builds a new object on each read, so retargeting this one leaves conn
			// pointing at "postgres".
			var targetConn = _connectionFactory.GlobalConnectionBuilder as NpgsqlConnectionStringBuilder;
			targetConn.Database = dbConn.Database;
			// CREATE EXTENSION acts on the current database, so this second connection reaches the
			// new database with admin rights.
			IDatabase adminDatabase = new PostgresDatabase("Helix6-Global-2", () => new Marr.Data.DataMapper(Npgsql.NpgsqlFactory.Instance, targetConn.ConnectionString) { SqlMode = Marr.Data.SqlModes.Text });
	        try
	        {
				database.GetDataMapper().ExecuteNonQuery(string.Format("CREATE USER {0} WITH PASSWORD '{1}'", QuotePostgresIdentifier(dbConn.Username), EscapePostgresLiteral(dbConn.Password)), 30);
	        }
	        catch (Exception ee)
	        {
		        // A failure here, such as the user already existing, is only logged, so database
		        // creation is still attempted.
		        _logger.Info("User {0} not created: {1}", dbConn.Username, ee.Message);
	        }
	        try
	        {
				// If this fails, for example because the database exists, every later step in the
				// block is skipped, including saving config.
				database.GetDataMapper().ExecuteNonQuery(string.Format("CREATE DATABASE {0} WITH OWNER {1}", QuotePostgresIdentifier(dbConn.Database), QuotePostgresIdentifier(dbConn.Username)), 30);
				adminDatabase.GetDataMapper().ExecuteNonQuery(string.Format(@"CREATE EXTENSION IF NOT EXISTS pg_trgm;"), 30);
				// ALTER SYSTEM persists settings on the server. pg_reload_conf applies the
				// reloadable ones, while max_connections and shared_buffers need a server restart.
				database.GetDataMapper().ExecuteNonQuery(string.Format(@"ALTER SYSTEM SET MAX_CONNECTIONS = 500"), 30);
				database.GetDataMapper().ExecuteNonQuery(string.Format(@"ALTER SYSTEM SET SHARED_BUFFERS = '1024MB'"), 30);
				database.GetDataMapper().ExecuteNonQuery(string.Format(@"ALTER SYSTEM SET WORK_MEM = '20MB'"), 30);
				database.GetDataMapper().ExecuteNonQuery(string.Format(@"ALTER SYSTEM SET MAINTENANCE_WORK_MEM = '200MB'"), 30);
				database.GetDataMapper().ExecuteNonQuery("SELECT pg_reload_conf()", 30);
				// Records the backend and app credentials so later Helix6ConnectionBuilder reads
				// and restarts use them.
				_configFileProvider.SetValue("Helix6DB", "postgres");
				_configFileProvider.SetValue("PostgresDBUser", dbConn.Username);
				_configFileProvider.SetValue("PostgresDBPassword", dbConn.Password);
				_configFileProvider.SetValue("PostgresDBName", dbConn.Database);
				((IHandle<ApplicationStartedEvent>)_configFileProvider).Handle(new ApplicationStartedEvent()); // Bit of a hack to update the connection string on initialization
	        }
	        catch (Exception ee)
	        {
		        _logger.Error(ee, "Database creation failed.");
	        }
		}

        public void Handle(PluginLoadedEvent message)
        {
	        // Table mappings are set up before any database object is created.
	        TableMapping.Map();

			CreatePostgresDatabase();
			CreateSQLServerDatabase();

            // Opens the plugin database from the current Helix6ConnectionBuilder with automatic
            // migration, then registers the wrapper so other components can resolve
            // IHelixDatabase.
            var helixDb = new HelixDatabase(message.Container.Resolve<IDbFactory>().Create(_connectionFactory.Helix6ConnectionBuilder, Core.Datastore.Migration.Framework.MigrationType.Auto, null, "Pelrarix.plugin.HelixServer", "Helix6"));
            message.Container.Register<IHelixDatabase>(helixDb);
        }

    }
}
