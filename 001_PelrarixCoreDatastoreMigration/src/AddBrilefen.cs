/*
 * Migration 5 creates two tables in the main database, BrilefenVial and BrilefenScenario, each
 * through TableForModel, and every added column is non-nullable.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(5)]
    public class AddBrilefen : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // ScenarioId is a plain integer column here, and this migration declares no foreign
            // key to BrilefenScenario.
            Create.TableForModel("BrilefenVial")
                .WithColumn("VialId").AsInt32().NotNullable()
                .WithColumn("Direction").AsString().NotNullable()
                .WithColumn("ScenarioId").AsInt32().NotNullable();

            Create.TableForModel("BrilefenScenario")
                .WithColumn("IdParking").AsString().NotNullable()
                .WithColumn("IpAddress").AsString().NotNullable()
                .WithColumn("Port").AsInt32().NotNullable()
                .WithColumn("ServiceName").AsString().NotNullable();
        }
    }
}
