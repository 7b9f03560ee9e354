/*
 * Schema version 49 creates the AforoHistory table, which records a count for an AforoId at a
 * given time.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(49)]
    public class Create_aforo_history : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // AforoId and Time are both indexed, so queries that filter on either column can use
            // an index.
            Create.TableForModel("AforoHistory")
                .WithColumn("AforoId").AsInt32().NotNullable().Indexed()
                .WithColumn("Time").AsDateTime().NotNullable().Indexed()
                .WithColumn("Count").AsInt32().NotNullable();
        }
    }
}
