/*
 * Creates the Audit table as migration 9, with time, source address, user id and action indexed,
 * plus details and an integer result; every column is required.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(9)]
    public class AddAuditTable : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Audit")
                .WithColumn("Timestamp").AsDateTime().NotNullable().Indexed()
                .WithColumn("SourceAddress").AsString().NotNullable().Indexed()
                .WithColumn("UserId").AsInt32().NotNullable().Indexed()
                .WithColumn("Action").AsString().NotNullable().Indexed()
                .WithColumn("Details").AsString(int.MaxValue).NotNullable()
                .WithColumn("Result").AsInt32().NotNullable(); 
        }
    }
}
