using FluentMigrator;
using Marr.Data.Mapping;
using Marr.Data.QGen;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration adds the association between Actuator and VaxALPR tables
    /// </summary>
	[FluentMigrator.Migration(12)]
	public class AddActuatorToVaxALPR : PelrarixMigrationBase
	{
		protected override void MainDbUpgrade()
		{
            Alter.Table("VaxALPR")
                .AddColumn("ActuatorId").AsInt32().NotNullable().WithDefaultValue(0);
        }
    }
}
