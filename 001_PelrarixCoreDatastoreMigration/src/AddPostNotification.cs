/*
 * Creates the PostNotification table as version 13, where each row ties a VaxId and CameraId to an
 * endpoint given by host, port and path.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration adds the necessary to send events to post endpoints
    /// </summary>
    [FluentMigrator.Migration(13)]
    public class AddPostNotification : PelrarixMigrationBase
    {
		protected override void MainDbUpgrade()
		{
            // All five columns are required, so a row cannot be saved with any endpoint part
            // missing.
            Create.TableForModel("PostNotification")
                .WithColumn("VaxId").AsInt32().NotNullable()
                .WithColumn("Host").AsString().NotNullable()
                .WithColumn("Port").AsInt32().NotNullable()         
                .WithColumn("Path").AsString().NotNullable()
                .WithColumn("CameraId").AsString().NotNullable();
        }
    }
}
