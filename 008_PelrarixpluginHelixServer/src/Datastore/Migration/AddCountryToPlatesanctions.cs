/*
 * Schema version 42 adds a required Country text column to the PlateSanctions table.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(42)]
    public class AddCountryToPlatesanctions : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // The default fills ESP into rows that already exist, since a NOT NULL column needs a
            // value for every existing row.
            Alter.Table("PlateSanctions")
               .AddColumn("Country").AsString().NotNullable().WithDefaultValue("ESP");
        }
    }
}
