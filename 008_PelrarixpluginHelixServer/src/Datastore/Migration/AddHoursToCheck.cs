/*
 * Migration 34 adds a required GraceHours integer to Cameras; its default of 0 fills existing rows
 * so the non-null rule can hold.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(34)]
    public class AddHoursToCheck : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Cameras")
                .AddColumn("GraceHours").AsInt32().NotNullable().WithDefaultValue(0);
        }        
    }
}
