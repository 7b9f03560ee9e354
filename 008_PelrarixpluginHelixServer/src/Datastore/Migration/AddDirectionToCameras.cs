/*
 * Migration 24 adds an integer ExpectedDirection column to Cameras.
 */
using FluentMigrator;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(24)]
   public class AddDirectionToCameras : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // The column is non-null, so the default of 0 fills every existing camera row.
         Alter.Table("Cameras")
            .AddColumn("ExpectedDirection")
            .AsInt32()
            .NotNullable()
            .WithDefaultValue(0);
      }
   }
}
