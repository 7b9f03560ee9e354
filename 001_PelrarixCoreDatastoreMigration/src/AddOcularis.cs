using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(36)]
    public class AddOcularis : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Ocularis")
                .WithColumn("PlateReaderId").AsInt32().NotNullable()
                .WithColumn("OcularisIP").AsString().NotNullable()
                .WithColumn("CameraGUID").AsString()
                .WithColumn("EventPlateReadedGUID").AsString()
                .WithColumn("EventPlateBlackListGUID").AsString()
                .WithColumn("EventPlateAuthorizedGUID").AsString()
                .WithColumn("EventPlateNotAuthorizedGUID").AsString();
        }
    }
}
