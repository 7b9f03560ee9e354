/*
 * Builds the SQL Server migration processor from a connection string: a
 * SQLServerMigrationDbFactory creates the connection, a SQL Server 2012 generator produces the
 * SQL, and both are handed to a SqlServerProcessor.
 */
using FluentMigrator;
using FluentMigrator.Runner;
using FluentMigrator.Runner.Generators;
using FluentMigrator.Runner.Generators.SqlServer;
using FluentMigrator.Runner.Initialization;
using FluentMigrator.Runner.Processors;
using FluentMigrator.Runner.Processors.SqlServer;
using System.Data.SqlClient;

namespace Pelrarix.Core.Datastore.Migration.Framework
{
    public class PelrarixSQLServerProcessorFactory : SqlServerProcessorFactory
    {
        public override IMigrationProcessor Create(string connectionString, IAnnouncer announcer, IMigrationProcessorOptions options)
        {
            var factory = new SQLServerMigrationDbFactory();
            var connection = factory.CreateConnection(connectionString);
            // LOOSE compatibility mode has the generator skip constructs it cannot express instead
            // of throwing.
            var quoter = new SqlServer2012Generator() { compatabilityMode = CompatabilityMode.LOOSE };

            // The same factory instance is passed on, so the processor and the connection share
            // one provider.
            return new SqlServerProcessor(connection, quoter, announcer, options, factory);
        }
    }
}
