/*
 * Migration 4 splits each plate's JSON list of image ids into one OCR image id and a list of the
 * remaining environment image ids. MainDbUpgrade first adds the two new columns. It then runs
 * UpdateImageIds on the migration's connection and transaction to fill them from the old ImageIds
 * column, and only after that drops ImageIds. Running the delete before the copy would lose the
 * data being moved.
 */
using FluentMigrator;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Linq;
using System.Data;

using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
   [Migration(4)]
   public class SplitImages : PelrarixMigrationBase
   {
      protected override void MainDbUpgrade()
      {
         Alter.Table("Plates")
            .AddColumn("OcrImageId")
               .AsInt32()
               .WithDefaultValue(0)
            .AddColumn("EnvImageIds")
               .AsString().NotNullable()
               .WithDefaultValue("[]");

         Execute.WithConnection(UpdateImageIds);

         Delete.Column("ImageIds").FromTable("Plates");
      }

      private void UpdateImageIds(IDbConnection dbcon, IDbTransaction trans)
      {
         var converter = new EmbeddedDocumentConverter();

         using (var cmd = dbcon.CreateCommand())
         {
            cmd.Transaction = trans;
            cmd.CommandText = "SELECT \"Id\",\"ImageIds\" FROM \"Plates\" ORDER BY \"Id\"";
            var rows = new DataTable();
            // All rows are loaded into a DataTable and the source reader is closed before any
            // UPDATE runs, because many providers do not allow a second command while a reader is
            // open on the same connection.
            using( var source = cmd.ExecuteReader() ) rows.Load( source );
            using( var reader = rows.CreateDataReader() )
            {
               while( reader.Read() )
               {
                  int plateId = reader.GetInt32( 0 );
                  string imageIdsText = reader.GetString( 1 );
                  // For example, "[7,8,9]" gives OcrImageId 7 and EnvImageIds built by the
                  // converter from [8,9]. An empty array or JSON null skips the update and leaves
                  // the row at its defaults of 0 and "[]".
                  var ids = JsonConvert.DeserializeObject( imageIdsText, typeof( int[] ) ) as int[];
                  List<int> imageIds = ids?.ToList();
                  if( imageIds != null && imageIds.Count > 0 )
                  {
                     int ocrImageId = imageIds[0];
                     imageIds.RemoveAt( 0 );
                     var imageIdsData = converter.ToDB( imageIds );

                     using( var updateCmd = dbcon.CreateCommand() )
                     {
                        updateCmd.Transaction = trans;
                        updateCmd.CommandText = "UPDATE \"Plates\" SET \"OcrImageId\" = @Param1, \"EnvImageIds\" = @Param2 WHERE \"Id\" = @Param3";
                        updateCmd.AddParameter( "@Param1", ocrImageId);
                        updateCmd.AddParameter( "@Param2", imageIdsData );
                        updateCmd.AddParameter( "@Param3", plateId);
                        updateCmd.ExecuteNonQuery();
                     }
                  }
               }
            }
         }
      }
   }
}
