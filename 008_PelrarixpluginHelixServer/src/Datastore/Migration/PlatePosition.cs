/*
 * Migration 2 adds an optional SmallPlatePath text column to Images.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(2)]
   public class PlatePosition : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // The column is nullable with no default, so existing images keep null.
         Alter.Table("Images")
            .AddColumn("SmallPlatePath")
            .AsString().Nullable();
      }
   }
}
