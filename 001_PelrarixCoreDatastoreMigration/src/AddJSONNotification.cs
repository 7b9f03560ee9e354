using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration adds the endpoints that plate reads are posted to as JSON (012 JSONNotification)
    /// </summary>
    [Migration(22)]
    public class AddJSONNotification : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("JSONNotification")
                .WithColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0)
                .WithColumn("URL").AsString().NotNullable()
                .WithColumn("CameraId").AsString().Nullable()
                .WithColumn("Username").AsString().Nullable()
                .WithColumn("Password").AsString().Nullable();
        }
    }
}
