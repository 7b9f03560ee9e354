/*
 * Creates the Galrivo table as version 16, linking a VaxId to a ComercioId and a VialId, plus the
 * host, path and port used to reach it.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// Class where we can find the migration for Galrivo
    /// </summary>
    [FluentMigrator.Migration(16)]
    public class Add_Galrivo : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // ComercioId is text while VialId is an integer, and every column is required with no
            // default.
            Create.TableForModel("Galrivo")
                .WithColumn("VaxId").AsInt32().NotNullable()
                .WithColumn("ComercioId").AsString().NotNullable()
                .WithColumn("VialId").AsInt32().NotNullable()
                .WithColumn("Host").AsString().NotNullable()
                .WithColumn("Path").AsString().NotNullable()
                .WithColumn("Port").AsInt32().NotNullable();

        }
    }
}
