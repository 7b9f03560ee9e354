/*
 * Migration 15 creates the Sections table, which links an entrance camera id to an exit camera id
 * and gives each link a name.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(15)]
    public class AddSections : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // Both camera id columns are indexed for lookup by either camera; Distance defaults to
            // 100 and MaximumSeconds to 0.
            Create.TableForModel("Sections")
                .WithColumn("Name").AsString().NotNullable()
                .WithColumn("Distance").AsInt32().NotNullable().WithDefaultValue(100)
                .WithColumn("MaximumSeconds").AsInt32().NotNullable().WithDefaultValue(0)
                .WithColumn("EntranceCameraId").AsInt32().NotNullable().Indexed()
                .WithColumn("ExitCameraId").AsInt32().NotNullable().Indexed();
        }        
    }
}
