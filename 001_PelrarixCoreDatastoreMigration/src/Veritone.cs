using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(41)]
    public class Veritone : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("VeritoneWork")
                .WithColumn("TaskId").AsString().NotNullable()
                .WithColumn("Status").AsInt32().NotNullable()
                .WithColumn("Helix6Url").AsString().NotNullable()
                .WithColumn("ApiKey").AsString().NotNullable()
                .WithColumn("Camera").AsString().NotNullable()
                .WithColumn("FileName").AsString();
        }
    }
}
