/*
 * Migration 26 creates a nonclustered index on Images.Timestamp for SQL Server; other databases
 * skip this step.
 */
using FluentMigrator;
using FluentMigrator.SqlServer;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(26)]
   public class CreateIndexOnImagesTimestampOnSqlServer : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // Protected is carried as an included column, so Timestamp-filtered queries can read it
         // from the index alone.
         IfDatabase( "sqlserver" )
            .Create.Index().OnTable( "Images" ).WithOptions().NonClustered().OnColumn( "Timestamp" ).Ascending().WithOptions()
            .Include( "Protected" );
      }
   }
}
