/*
 * Schema version 39 adds two nullable text columns to Users, for a Pushbullet API key and the
 * selected devices; existing users get null in both.
 */
using System;
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(39)]
    public class AddPushbullet : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Users")
                .AddColumn("PushbulletApikey").AsString().Nullable()
                .AddColumn("PushbulletSelectedDevices").AsString().Nullable();
        }
    }
}
