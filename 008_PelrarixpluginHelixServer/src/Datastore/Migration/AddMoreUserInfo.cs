/*
 * Migration 5 adds optional profile columns to Users.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(5)]
   public class AddMoreUserInfo : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // All four are nullable text columns with no default, so existing users hold null in each
         // until a value is written.
         Alter.Table("Users")
            .AddColumn("Email").AsString().Nullable()
            .AddColumn("FirstName").AsString().Nullable()
            .AddColumn("LastName").AsString().Nullable()
            .AddColumn("UserId").AsString().Nullable();
      }
   }
}
