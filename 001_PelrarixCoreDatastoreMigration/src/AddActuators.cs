/*
 * Creates the Actuator table as version 11, holding each actuator's address, port, credentials,
 * channel, state and period. Version 12 later links VaxALPR rows to it.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration introduces the new table Actuator for configuring the opening barrier
    /// </summary>
	[FluentMigrator.Migration(11)]
    public class AddActuators : PelrarixMigrationBase
    {
		protected override void MainDbUpgrade()
		{
            // Every column is NotNullable with no default, so an insert must supply all eight
            // values.
            Create.TableForModel("Actuator")
                .WithColumn("Type").AsString().NotNullable()
                .WithColumn("IP").AsString().NotNullable()
                .WithColumn("Port").AsInt32().NotNullable()
                .WithColumn("User").AsString().NotNullable()
                .WithColumn("Password").AsString().NotNullable()
                .WithColumn("Channel").AsInt32().NotNullable()
                .WithColumn("State").AsInt32().NotNullable()
                .WithColumn("Period").AsInt32().NotNullable();
		}
    }
}
