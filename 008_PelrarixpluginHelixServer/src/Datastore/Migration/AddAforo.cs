/*
 * Schema migration 13 creates the Aforos table, which holds a name, a count starting at 0,
 * entrance and exit camera id strings, and a required reset time for each row.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(13)]
    public class AddAforo : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Aforos")
                .WithColumn("Name").AsString().NotNullable()
                .WithColumn("Count").AsInt32().WithDefaultValue(0)
                .WithColumn("EntranceCameraIds").AsString().NotNullable()
                .WithColumn("ExitCameraIds").AsString().NotNullable()
                .WithColumn("ResetTime").AsDateTime().NotNullable();
        }        
    }
}
