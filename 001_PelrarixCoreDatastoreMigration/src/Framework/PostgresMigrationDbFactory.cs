/*
 * Supplies Npgsql's provider factory to FluentMigrator's DbFactoryBase, so the connections and
 * commands it creates target PostgreSQL.
 */
using System.Data.Common;
using Npgsql;
using FluentMigrator.Runner.Initialization;
using FluentMigrator.Runner.Processors;
using FluentMigrator.Runner.Processors.Postgres;

namespace Pelrarix.Core.Datastore.Migration.Framework
{
    public class PostgresMigrationDbFactory : DbFactoryBase
    {
        protected override DbProviderFactory CreateFactory()
        {
            return NpgsqlFactory.Instance;
        }
    }
}
