/*
 * Migration 3 adds detection tracking columns to ListItems.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(3)]
   public class ListItems : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // LastDetection stays null until it is set; HitCount starts at 0 for existing rows and is
         // indexed.
         Alter.Table("ListItems")
            .AddColumn("LastDetection")
               .AsDateTime().Nullable()
            .AddColumn("HitCount")
               .AsInt32()
               .WithDefaultValue(0)
               .Indexed();
      }
   }
}
