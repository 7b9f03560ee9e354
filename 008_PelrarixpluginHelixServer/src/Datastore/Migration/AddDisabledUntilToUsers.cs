/*
 * Migration 10 adds DisabledUntil and WrongLoginCount to Users.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(10)]
    public class AddDisabledUntilToUsers : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Users")
                .AddColumn("DisabledUntil").AsDateTime().Nullable()
                .AddColumn("WrongLoginCount").AsInt32().WithDefaultValue(0);
        }
    }
}
