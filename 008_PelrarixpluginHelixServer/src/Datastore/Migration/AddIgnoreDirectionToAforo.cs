/*
 * Migration 21 adds an IgnoreCarDirection integer flag to Aforos.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(21)]
   public class AddIgnoreDirectionToAforo : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // Existing and new rows default to 1, so the flag starts set.
         Alter.Table("Aforos").AddColumn("IgnoreCarDirection").AsInt32().WithDefaultValue( 1 );
      }
   }
}
