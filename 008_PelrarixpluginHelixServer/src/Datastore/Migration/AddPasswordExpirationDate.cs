/*
 * Schema version 40 adds a nullable PasswordExpirationDate column to Users, so users that already
 * exist start with no expiration value.
 */
using System;
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(40)]
    public class AddPasswordExpirationDate : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Users")
                .AddColumn("PasswordExpirationDate").AsDateTime().Nullable();
        }
    }

}
