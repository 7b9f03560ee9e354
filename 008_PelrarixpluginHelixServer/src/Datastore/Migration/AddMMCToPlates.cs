/*
 * Migration 30 adds indexed vehicle maker, model and color text columns to Plates.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(30)]
   public class AddMMCToPlates : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // Each column defaults to "UNKNOWN", so plates stored before this migration read that
         // value instead of null.
         Alter.Table("Plates")
            .AddColumn("VehicleMaker").AsString()
            .Indexed()
            .WithDefaultValue( "UNKNOWN" )
            .AddColumn("VehicleModel").AsString()
            .Indexed()
            .WithDefaultValue("UNKNOWN")
            .AddColumn("VehicleColor").AsString()
            .Indexed()
            .WithDefaultValue("UNKNOWN");
      }
   }
}
