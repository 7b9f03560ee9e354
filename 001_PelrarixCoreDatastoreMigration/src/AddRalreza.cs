/*
 * Migration 7 creates the Ralreza table in the main database, with a vial id, a terminal id and an
 * integer Delay, all required.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(7)]
    public class AddRalreza : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Ralreza")
                .WithColumn("VialId").AsInt32().NotNullable()
                .WithColumn("TerminalId").AsInt32().NotNullable()
                .WithColumn("Delay").AsInt32().NotNullable();
        }
    }
}
