/*
 * Migration 25 adds a KamikazeAlarm integer flag to Zones.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(25)]
   public class AddKamikazeAlarm : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // The column is required, and the default of 0 fills every existing zone row.
         Alter.Table("Zones")
            .AddColumn("KamikazeAlarm")
            .AsInt32()
            .NotNullable()
            .WithDefaultValue(0);
      }
   }
}
