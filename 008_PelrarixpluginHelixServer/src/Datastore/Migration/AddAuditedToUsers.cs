/*
 * Migration 11 adds a required integer Audited column to Users.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(11)]
    public class AddAuditedToUsers : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Users")
                .AddColumn("Audited").AsInt32().NotNullable().WithDefaultValue(0);
        }
    }
}
