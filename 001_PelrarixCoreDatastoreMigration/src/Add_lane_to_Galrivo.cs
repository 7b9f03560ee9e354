/*
 * Migration 20 alters the existing Galrivo table by adding three non-nullable integer columns.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(20)]
    public class Add_lane_to_Galrivo : PelrarixMigrationBase
    {

        protected override void MainDbUpgrade()
        {
            // The defaults give rows that already exist a value for each new NotNullable column:
            // Left and DelayTime start at 0 and Right at 2000.
            Alter.Table("Galrivo")
                .AddColumn("Left").AsInt32().NotNullable().WithDefaultValue(0)
                .AddColumn("Right").AsInt32().NotNullable().WithDefaultValue(2000)
                .AddColumn("DelayTime").AsInt32().NotNullable().WithDefaultValue(0);
        }
    }
}
