/*
 * Migration 36 extends three tables: PlateSanctions gains nullable plate number, camera id, taken
 * time and failed export time, Sanctions gains LicenceWithdrawal, and Zones gains a nullable town
 * code.
 */
using System;
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(36)]
    public class AddPlatenumberCameraidToPlatesanctions : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("PlateSanctions")
                .AddColumn("PlateNumber").AsString().Nullable().WithDefaultValue(null)
                .AddColumn("CameraId").AsInt32().Nullable().WithDefaultValue(null)
                .AddColumn("TakenOn").AsDateTime().Nullable().WithDefaultValue(null)
                .AddColumn("FailedExport").AsDateTime().Nullable().WithDefaultValue(null);

            // Unlike the other new columns here, LicenceWithdrawal defaults to 0 rather than null,
            // so existing sanctions read 0.
            Alter.Table("Sanctions")
                .AddColumn("LicenceWithdrawal").AsInt32().Nullable().WithDefaultValue(0);
            
            Alter.Table("Zones")
                .AddColumn("TownCode").AsString().Nullable().WithDefaultValue(null);
        }
    }
}
