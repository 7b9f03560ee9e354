/*
 * Migration 27 adds time-in-zone alarm settings to Aforos.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(27)]
   public class AddTimeInZoneAlarm : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // Existing rows get TimeInZoneAlarm 0 and MaxMinutesInZone 60; both columns are non-null
         // integers.
         Alter.Table("Aforos")
            .AddColumn("TimeInZoneAlarm").AsInt32().NotNullable().WithDefaultValue(0)
            .AddColumn("MaxMinutesInZone").AsInt32().NotNullable().WithDefaultValue(60);
      }
   }
}
