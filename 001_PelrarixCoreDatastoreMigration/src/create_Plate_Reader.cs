/*
 * Migration 17 creates the PlateReader table and fills it with one row per VaxALPR row. Each new
 * row takes that row's VaxID as its Id, carries over the buffer and environment-image settings,
 * and gets Type PCPelrarixReader. Migration 18 later drops these columns from VaxALPR, so the copy
 * must happen here first.
 */
using System.Data;
using FluentMigrator;
using Newtonsoft.Json;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(17)]
    public class create_Plate_Reader : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("PlateReader")
                .WithColumn("Type").AsString().NotNullable().WithDefaultValue("PCPelrarixReader")
                .WithColumn("Prebuffer").AsInt32().NotNullable().WithDefaultValue(0)
                .WithColumn("Postbuffer").AsInt32().NotNullable().WithDefaultValue(0)
                .WithColumn("EnvironmentImagesNumber").AsInt32().NotNullable().WithDefaultValue(0);

            Execute.WithConnection(UpdatePlateReaders);
        }

        /// <summary>
        /// Buffers all VaxALPR rows, then inserts one PlateReader row for each. For example, a
        /// VaxALPR row with VaxID 40, Prebuffer 3, Postbuffer 5 and EnvironmentImagesNumber 2
        /// becomes PlateReader row 40 with those three values.
        /// </summary>
        private void UpdatePlateReaders(IDbConnection dbcon, IDbTransaction trans)
        {
            var embeddedConverter = new EmbeddedDocumentConverter();

            using (var selectCommand = dbcon.CreateCommand())
            {
                selectCommand.Transaction = trans;
                selectCommand.CommandText =
                    "SELECT \"Id\",\"VaxID\",\"Prebuffer\",\"Postbuffer\",\"EnvironmentImagesNumber\" FROM \"VaxALPR\" ORDER BY \"Id\"";
                // PostgreSQL runs one command at a time on a connection: the rows are read before they are updated.
                var rows = new DataTable();
                using (var source = selectCommand.ExecuteReader()) rows.Load(source);
                using (var reader = rows.CreateDataReader())
                {
                    while (reader.Read())
                    {
                        var id = reader.GetInt32(0);
                        var vaxId = reader.GetInt32(1);
                        var preBuffer = reader.GetInt32(2);
                        var postBuffer = reader.GetInt32(3);
                        var environmentImagesNumber = reader.GetInt32(4);

                        using (var insertCommand = dbcon.CreateCommand())
                        {
                            insertCommand.Transaction = trans;
                            // No column list is given, so values are matched to columns by
                            // position. The parameters must follow the table's column order, with
                            // the VaxID landing in Id and the type string in Type.
                            insertCommand.CommandText =
                                "INSERT INTO \"PlateReader\" VALUES (@Param1,@Param2,@Param3,@Param4,@Param5)";
                            insertCommand.AddParameter("@Param1", vaxId);
                            insertCommand.AddParameter("@Param2", "PCPelrarixReader");
                            insertCommand.AddParameter("@Param3", preBuffer);
                            insertCommand.AddParameter("@Param4", postBuffer);
                            insertCommand.AddParameter("@Param5", environmentImagesNumber);
                            insertCommand.ExecuteNonQuery();
                        }
                    }
                }
            }
        }
    }
}
