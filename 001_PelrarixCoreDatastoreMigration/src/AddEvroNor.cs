using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration adds the video-management server that events are sent to, and the devices that stand
    /// for each plate reader there (015 EvroNor)
    /// </summary>
    [Migration(23)]
    public class AddEvroNor : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("EvroNor")
                .WithColumn("CoreIP").AsString().Nullable()
                .WithColumn("Username").AsString().Nullable()
                .WithColumn("Password").AsString().Nullable()
                .WithColumn("SendAuth").AsInt32().NotNullable().WithDefaultValue(1)
                .WithColumn("SendNoAuth").AsInt32().NotNullable().WithDefaultValue(1)
                .WithColumn("SendRead").AsInt32().NotNullable().WithDefaultValue(1)
                .WithColumn("SendBlacklist").AsInt32().NotNullable().WithDefaultValue(1);

            Create.TableForModel("EvroNorDevices")
                .WithColumn("PlateReaderId").AsInt32().NotNullable()
                .WithColumn("EvroNorId").AsString().Nullable()
                .WithColumn("FriendlyName").AsString().Nullable()
                .WithColumn("DeviceId").AsString().Nullable();
        }
    }
}
