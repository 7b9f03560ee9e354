/*
 * Migration 28 indexes the Plate column of ListItems.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(28)]
   public class AddPlateIndexToListItem : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // The index name and ordering are left to FluentMigrator's defaults.
         Create.Index().OnTable("ListItems").OnColumn("Plate");
      }
   }
}
