/*
 * Migration 22 adds prowling alarm settings to Zones: a flag plus a detection count and a minutes
 * value.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(22)]
   public class AddProwlingAlertsToZones : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // Existing zones get ProwlingAlarm 0, ProwlingTimesDetected 5 and ProwlingMinutes 15; all
         // three are required integers.
         Alter.Table("Zones")
            .AddColumn("ProwlingAlarm")
            .AsInt32()
            .NotNullable()
            .WithDefaultValue(0)
            .AddColumn("ProwlingTimesDetected")
            .AsInt32()
            .NotNullable()
            .WithDefaultValue(5)
            .AddColumn("ProwlingMinutes")
            .AsInt32()
            .NotNullable()
            .WithDefaultValue(15);
      }
   }
}
