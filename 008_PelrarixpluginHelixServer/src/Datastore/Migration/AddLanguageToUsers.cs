/*
 * Migration 12 adds a required Language string to Users.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(12)]
    public class AddLanguageToUsers : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Users")
                .AddColumn("Language").AsString().NotNullable().WithDefaultValue("en");
        }
    }
}
