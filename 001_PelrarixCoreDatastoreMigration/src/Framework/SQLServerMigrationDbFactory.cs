/*
 * Supplies the System.Data.SqlClient provider factory, which PelrarixSQLServerProcessorFactory
 * uses to create SQL Server connections.
 */
using System.Data.Common;
using System.Data.SqlClient;
using FluentMigrator.Runner.Processors;

namespace Pelrarix.Core.Datastore.Migration.Framework
{
    public class SQLServerMigrationDbFactory : DbFactoryBase
    {
        protected override DbProviderFactory CreateFactory()
        {
            return SqlClientFactory.Instance;
        }
    }
}
