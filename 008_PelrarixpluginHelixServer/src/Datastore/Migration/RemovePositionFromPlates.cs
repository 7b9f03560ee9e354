/*
 * Migration 6 moves PlatePosition from Plates to Images. It adds the column to Images, copies each
 * plate's value onto the image named by that plate's OcrImageId, then drops the column from
 * Plates.
 */
using System.Data;
using FluentMigrator;
using Newtonsoft.Json;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(6)]
    public class RemovePositionFromPlates : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade() {
            // Nullable, so images that no plate points to keep no position.
            Alter.Table("Images")
                .AddColumn("PlatePosition")
                .AsString()
                .Nullable();

            // Runs between the schema steps, so the new column exists before the copy and Plates
            // still has its column while it is read.
            Execute.WithConnection(UpdateImagePosition);

            // Dropping only after the copy keeps the positions; dropping earlier would lose them.
            Delete.Column("PlatePosition").FromTable("Plates");
        }

        private void UpdateImagePosition(IDbConnection dbcon, IDbTransaction trans) {
            var converter = new EmbeddedDocumentConverter(new JsonConverter[0]);
            using (var cmd = dbcon.CreateCommand()) {
                cmd.Transaction = trans;
                // ORDER BY Id fixes the update order. If plates 3 and 5 both point at image 42,
                // plate 5 writes last and its position stays.
                cmd.CommandText = @"SELECT ""Id"",""OcrImageId"",""PlatePosition"" FROM ""Plates"" ORDER BY ""Id""";
                var rows = new DataTable();
                // All rows are loaded into memory first, so the reader is closed before updates
                // run on the same connection.
                using (var source = cmd.ExecuteReader()) rows.Load(source);
                using (var reader = rows.CreateDataReader()) {
                    while (reader.Read()) {
                        int id = reader.GetInt32(0);
                        int imageId = reader.GetInt32(1);
                        string pos = reader.GetString(2);

                        using (var update = dbcon.CreateCommand()) {
                            // Each update joins the migration's transaction along with the read.
                            update.Transaction = trans;
                            update.CommandText = "UPDATE \"Images\" SET \"PlatePosition\" = @Param1  WHERE \"Id\" = @Param2";
                            update.AddParameter("@Param1", pos);
                            update.AddParameter("@Param2", imageId);
                            update.ExecuteNonQuery();
                        }
                    }
                }
            }
        }
    }
}
