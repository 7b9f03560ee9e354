/*
 * Schema version 2 of the main database creates the HelixSystems table, which stores connection
 * settings: host, port, user, password and database name.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(2)]
    public class AddHelixSystem : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // Every column is non-nullable, and all but IP carry a default, so an insert has to
            // supply IP.
            Create.TableForModel("HelixSystems")
                .WithColumn("IP").AsString().NotNullable()
                .WithColumn("Port").AsInt32().NotNullable().WithDefaultValue(3306)
                .WithColumn("User").AsString().NotNullable().WithDefaultValue("root")
                .WithColumn("Pass").AsString().NotNullable().WithDefaultValue("<PASSWORD>")
                .WithColumn("DB").AsString().NotNullable().WithDefaultValue("_replicated");
        }
    }
}
