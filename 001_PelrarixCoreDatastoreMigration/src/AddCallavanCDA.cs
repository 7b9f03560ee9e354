/*
 * Migration 6 adds a vial table and a scenario table to the main database in the same shape as
 * migration 5, with Prefix in place of Direction and an extra ExitingTime integer on scenarios.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(6)]
    public class AddCallavanCDA : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("CallavanCDAVial")
                .WithColumn("VialId").AsInt32().NotNullable()
                .WithColumn("Prefix").AsString().NotNullable()
                .WithColumn("ScenarioId").AsInt32().NotNullable()
                ;

            // Every column is NotNullable with no default, so each insert must supply IdCDA,
            // IpAddress, Port, ServiceName and ExitingTime.
            Create.TableForModel("CallavanCDAScenario")
                .WithColumn("IdCDA").AsString().NotNullable()
                .WithColumn("IpAddress").AsString().NotNullable()
                .WithColumn("Port").AsInt32().NotNullable()
                .WithColumn("ServiceName").AsString().NotNullable()
                .WithColumn("ExitingTime").AsInt32().NotNullable()
                ;
        }
    }
}
