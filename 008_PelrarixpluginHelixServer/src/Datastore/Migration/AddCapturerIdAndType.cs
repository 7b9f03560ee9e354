/*
 * Migration 17 adds capturer and alarm columns to Plates, each with its own index.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(17)]
   public class AddCapturerIdAndType : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // CapturerId and CapturerType stay null on existing rows, while IsAlarm starts at 0 and
         // AlarmListIds at the text "[]", an empty JSON array.
         Alter.Table("Plates")
            .AddColumn("CapturerId")
            .AsString()
            .Nullable()
            .Indexed()
            .AddColumn("CapturerType")
            .AsString()
            .Nullable()
            .Indexed()
            .AddColumn("IsAlarm")
            .AsInt32()
            .NotNullable()
            .WithDefaultValue(0)
            .Indexed()
            .AddColumn("AlarmListIds")
            .AsString()
            .NotNullable()
            .WithDefaultValue( "[]" )
            .Indexed();
      }
   }
}
