using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(24)]
    public class AddActuatorDescription : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Actuator")
                .AddColumn("Description").AsString().Nullable();
        }
    }
}
