/*
 * Migration 8 adds UserIds and OwnerId to PlateLists.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(8)]
    public class AddUserIdsToLists : PelrarixMigrationBase
    {

        protected override void MainDbUpgrade()
        {
            Alter.Table("PlateLists")
                .AddColumn("UserIds").AsString().NotNullable().WithDefaultValue("[]")
                .AddColumn("OwnerId").AsInt32().NotNullable().WithDefaultValue(0);
        }
    }
}
