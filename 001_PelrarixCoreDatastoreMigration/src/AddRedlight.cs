using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(39)]
    public class AddRedlight : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Redlight")
                .WithColumn("BaseFolder").AsString().NotNullable().WithDefaultValue(@"C:\Infracciones")
                .WithColumn("IndexesFile").AsString().NotNullable().WithDefaultValue(@"infracciones.txt")
                .WithColumn("OcrCameraId").AsInt32()
                .WithColumn("OverviewCameraId").AsInt32()
                .WithColumn("PreserveDays").AsInt32().WithDefaultValue(60)
                .WithColumn("ApiKey").AsString().NotNullable()
                .WithColumn("Helix6Url").AsString().NotNullable().WithDefaultValue("http://127.0.0.1:8080/helix6")
                .WithColumn("GracePeriod").AsInt32().NotNullable().WithDefaultValue("0");
        }
    }
}
