/*
 * Migration 16 adds required SpeedAlarm and SpeedLimit integers to Zones, both defaulting to 0 so
 * existing zones can take the non-null columns.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(16)]
    public class AddSpeedAlertToZones : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Zones")
                .AddColumn("SpeedAlarm").AsInt32().NotNullable().WithDefaultValue(0)
                .AddColumn("SpeedLimit").AsInt32().NotNullable().WithDefaultValue(0);
        }        
    }
}
