/*
 * Migration 29 indexes Images.Timestamp on PostgreSQL and SQLite only.
 */
using FluentMigrator;
using FluentMigrator.Runner.Extensions;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(29)]
   public class AddTimestampIndexToImages : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // SQL Server is left out here because migration 26 gives it a covering index on this
         // column.
         IfDatabase( "postgres" ).Create.Index().OnTable( "Images" ).OnColumn( "Timestamp" );
         IfDatabase( "sqlite" ).Create.Index().OnTable( "Images" ).OnColumn( "Timestamp" );
      }
   }
}
