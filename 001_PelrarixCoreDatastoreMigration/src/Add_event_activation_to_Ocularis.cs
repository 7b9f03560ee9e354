using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;


namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(37)]
    public class Add_event_activation_to_Ocularis : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Ocularis")
                .AddColumn("SendPlateReadedEvents").AsBoolean().NotNullable().WithDefaultValue(true)
                .AddColumn("SendBlackListEvents").AsBoolean().NotNullable().WithDefaultValue(true)
                .AddColumn("SendAuthorizedEvents").AsBoolean().NotNullable().WithDefaultValue(true)
                .AddColumn("SendNonAuthorizedEvents").AsBoolean().NotNullable().WithDefaultValue(true);
        }
    }
}
