using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;


namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(38)]
    public class Modify_actuators : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
             Alter.Table("ActuatorPlateReader")
                .AddColumn("EventType").AsInt32().NotNullable().WithDefaultValue(1);
        }
    }
}
