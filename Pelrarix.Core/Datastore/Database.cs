using System;
using System.Data.Common;
using System.Reflection;
using System.Threading.Tasks;
using FluentMigrator.Runner;
using FluentMigrator.Runner.Initialization;
using Marr.Data;
using Microsoft.Extensions.DependencyInjection;
using Npgsql;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Core.Datastore.Migration.Framework;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.PlateReaders;

namespace Pelrarix.Core.Datastore
{
    public interface IDatabase
    {
        IDataMapper GetDataMapper();
        Version Version { get; }
        void Vacuum();
        Task VacuumAsync();
    }

    public interface IMainDatabase : IDatabase
    {
    }

    public abstract class Database : IDatabase
    {
        private readonly Func<IDataMapper> _dataMapperFactory;

        protected Database(string databaseName, Func<IDataMapper> dataMapperFactory)
        {
            Name = databaseName;
            _dataMapperFactory = dataMapperFactory;
        }

        public string Name { get; private set; }

        public IDataMapper GetDataMapper()
        {
            return _dataMapperFactory();
        }

        /// <summary>The latest migration applied.</summary>
        public Version Version
        {
            get { return new Version(Convert.ToInt32(GetDataMapper().ExecuteScalar("SELECT MAX(\"Version\") FROM \"VersionInfo\"")), 0); }
        }

        public abstract void Vacuum();

        public Task VacuumAsync()
        {
            return Task.Run(() => Vacuum());
        }
    }

    public class PostgresDatabase : Database
    {
        public PostgresDatabase(string databaseName, Func<IDataMapper> dataMapperFactory)
            : base(databaseName, dataMapperFactory)
        {
        }

        public override void Vacuum()
        {
            GetDataMapper().ExecuteNonQuery("VACUUM ANALYZE", 3600);
        }
    }

    public class SQLServerDatabase : Database
    {
        public SQLServerDatabase(string databaseName, Func<IDataMapper> dataMapperFactory)
            : base(databaseName, dataMapperFactory)
        {
        }

        public override void Vacuum()
        {
            GetDataMapper().ExecuteNonQuery("DBCC SHRINKDATABASE (0)", 3600);
        }
    }

    public class MainDatabase : IMainDatabase
    {
        private readonly IDatabase _database;

        public MainDatabase(IDatabase database)
        {
            _database = database;
        }

        public IDataMapper GetDataMapper()
        {
            return _database.GetDataMapper();
        }

        public Version Version
        {
            get { return _database.Version; }
        }

        public void Vacuum()
        {
            _database.Vacuum();
        }

        public Task VacuumAsync()
        {
            return _database.VacuumAsync();
        }
    }

    public interface IDbFactory
    {
        IDatabase Create(DbConnectionStringBuilder connectionBuilder, MigrationType migrationType, string migrationNamespace, string assemblyName, string databaseName);
    }

    public class DbFactory : IDbFactory
    {
        /// <summary>
        /// Opens (creating it if missing) the core database named by the config file's MainDBName on PostgresDBHost as
        /// DBAdminUser (the arguments dbhost, dbuser, dbpass come first), migrates it and registers it as IMainDatabase.
        /// </summary>
        public static void RegisterDatabase(IContainer container)
        {
            var config = container.Resolve<IConfigFileProvider>();
            var args = container.Resolve<IStartupContext>().Args;
            var builder = new NpgsqlConnectionStringBuilder
            {
                Host = args.TryGetValue("dbhost", out var host) ? host : config.PostgresDBHost,
                Username = args.TryGetValue("dbuser", out var user) ? user : config.DBAdminUser,
                Password = args.TryGetValue("dbpass", out var password) ? password : config.DBAdminPassword,
                Database = config.MainDBName
            };
            new Marr.Data.Mapping.FluentMappings(true).Entity<Config>().RegisterModel("Config");
            new Marr.Data.Mapping.FluentMappings(true).Entity<PlateReader>().RegisterModel("PlateReader");
            try
            {
                var database = container.Resolve<IDbFactory>().Create(builder, MigrationType.Main, "Pelrarix.Core.Datastore.Migration", "Pelrarix.Core", "Main");
                container.Register<IMainDatabase>(new MainDatabase(database));
            }
            catch (Exception e)
            {
                throw new TerminateApplicationException("The core database could not be opened: " + e.Message, e);
            }
        }

        /// <summary>Opens a PostgreSQL database (creating it if missing) and applies the assembly's migrations to it.</summary>
        public IDatabase Create(DbConnectionStringBuilder connectionBuilder, MigrationType migrationType, string migrationNamespace, string assemblyName, string databaseName)
        {
            if (!(connectionBuilder is NpgsqlConnectionStringBuilder builder)) throw new NotSupportedException("Only PostgreSQL databases can be opened here");
            CreatePostgresDatabase(builder);
            var services = new ServiceCollection()
                .AddFluentMigratorCore()
                .ConfigureRunner(r => r.AddPostgres92().WithGlobalConnectionString(builder.ConnectionString).ScanIn(Assembly.Load(assemblyName)).For.Migrations())
                .Configure<TypeFilterOptions>(o => o.Namespace = migrationNamespace)
                .AddSingleton(new MigrationContext(migrationType))
                .BuildServiceProvider(false);
            using (services)
            using (var scope = services.CreateScope())
            {
                scope.ServiceProvider.GetRequiredService<IMigrationRunner>().MigrateUp();
            }
            return new PostgresDatabase(databaseName, () => new DataMapper(NpgsqlFactory.Instance, builder.ConnectionString) { SqlMode = SqlModes.Text });
        }

        private static void CreatePostgresDatabase(NpgsqlConnectionStringBuilder builder)
        {
            var server = new NpgsqlConnectionStringBuilder(builder.ConnectionString) { Database = "postgres", Pooling = false };
            using (var connection = new NpgsqlConnection(server.ConnectionString))
            {
                connection.Open();
                using (var exists = new NpgsqlCommand("SELECT 1 FROM pg_database WHERE datname = @name", connection))
                {
                    exists.Parameters.AddWithValue("name", builder.Database);
                    if (exists.ExecuteScalar() != null) return;
                }
                using (var create = new NpgsqlCommand("CREATE DATABASE \"" + builder.Database.Replace("\"", "\"\"") + "\"", connection))
                {
                    create.ExecuteNonQuery();
                }
            }
        }
    }
}
