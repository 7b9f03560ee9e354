/*
 * Migration 7 adds an integer ReportType column to Cameras.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(7)]
    public class AddReportTypeCamera : PelrarixMigrationBase
    {

        protected override void MainDbUpgrade()
        {
            Alter.Table("Cameras")
                .AddColumn("ReportType")
                .AsInt32().WithDefaultValue(0);
        }
    }
}
