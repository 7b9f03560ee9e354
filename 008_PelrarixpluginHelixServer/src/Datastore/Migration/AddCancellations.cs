/*
 * Schema migration 32 creates the Cancellations table, where each row pairs a required code with a
 * required description, both stored as strings.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(32)]
    public class AddCancellations : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Cancellations")
                .WithColumn("Code").AsString().NotNullable()
                .WithColumn("Description").AsString().NotNullable();
        }        
    }
}
