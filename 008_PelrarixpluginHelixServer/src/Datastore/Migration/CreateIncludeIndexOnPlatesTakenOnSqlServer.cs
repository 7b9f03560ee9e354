/*
 * Migration 23 replaces the plain TakenOn index on Plates with a nonclustered one that includes
 * CameraId, on SQL Server only.
 */
using FluentMigrator;
using FluentMigrator.SqlServer;

using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(23)]
   public class CreateIncludeIndexOnPlatesTakenOnSqlServer : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         // The old index is dropped first so two indexes do not cover the same column.
         IfDatabase( "sqlserver" )
            .Delete.Index().OnTable( "Plates" ).OnColumn( "TakenOn" );

         // Including CameraId lets queries filtered by TakenOn read it from the index alone.
         IfDatabase( "sqlserver" )
            .Create.Index().OnTable( "Plates" ).WithOptions().NonClustered().OnColumn( "TakenOn" ).Ascending().WithOptions()
            .Include( "CameraId" );
      }
   }
}
