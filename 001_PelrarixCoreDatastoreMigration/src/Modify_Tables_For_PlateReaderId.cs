/*
 * Migration 18 replaces each integration table's old reader-id column (VialId, VaxId or VaxID)
 * with an integer PlateReaderId column. Each table goes through the same fixed order: add the
 * column with default 0, copy the old id into it row by row through UpdatePlateReaders inside the
 * migration's transaction, then drop the old column. The copy has to come before the drop. The two
 * ALPR tables also lose their buffer and image-count columns and are renamed. Before the Arquero
 * table loses those columns, any of its readers not already in PlateReader (filled by migration
 * 17) is added there.
 */
using System.Data;
using FluentMigrator;
using Newtonsoft.Json;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(18)]
    public class Modify_Tables_For_PlateReaderId : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            /////////
            #region Brilefen Update
            /////////
            Alter.Table("BrilefenVial")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            // This must stay above the Delete: the copy selects VialId, which the next line drops.
            Execute.WithConnection(UpdatePlateReadersBrilefen);
            Delete.Column("VialId").FromTable("BrilefenVial");
            #endregion

            /////////
            #region Ralreza Update
            /////////
            Alter.Table("Ralreza")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            Execute.WithConnection(UpdatePlateReadersRalreza);
            Delete.Column("VialId").FromTable("Ralreza");
            #endregion

            /////////
            #region SkiData Update
            /////////
            Alter.Table("SkiData")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            Execute.WithConnection(UpdatePlateReadersSkidata);
            Delete.Column("VialId").FromTable("SkiData");
            #endregion

            /////////
            #region PostNotification Update
            /////////
            Alter.Table("PostNotification")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            Execute.WithConnection(UpdatePlateReadersPostNotifications);
            Delete.Column("VaxId").FromTable("PostNotification");
            #endregion

            /////////
            #region Galrivo Update
            /////////
            Alter.Table("Galrivo")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            Execute.WithConnection(UpdatePlateReadersGalrivo);
            Delete.Column("VaxId").FromTable("Galrivo");
            #endregion

            /////////
            #region Helix Update
            /////////
            Alter.Table("VaxALPR")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            Execute.WithConnection(UpdatePlateReadersHelix5DB);
            Delete.Column("VaxID").FromTable("VaxALPR");
            // These settings were already copied into PlateReader by migration 17, keyed by VaxID,
            // so dropping them here loses nothing for Helix readers.
            Delete.Column("Prebuffer").FromTable("VaxALPR");
            Delete.Column("Postbuffer").FromTable("VaxALPR");
            Delete.Column("EnvironmentImagesNumber").FromTable("VaxALPR");
            // Migration 19 adds its overlay columns to HelixPlateReaders, so it relies on this new
            // name.
            Rename.Table("VaxALPR").To("HelixPlateReaders");
            #endregion

            Alter.Table("VaxALPR_Arquero")
                .AddColumn("PlateReaderId").AsInt32().NotNullable().WithDefaultValue(0);
            Execute.WithConnection(UpdatePlateReadersArquero);
            // An Arquero reader that has no plate reader yet gets one, which keeps its buffers.
            Execute.Sql("INSERT INTO \"PlateReader\" (\"Id\",\"Prebuffer\",\"Postbuffer\",\"EnvironmentImagesNumber\") " +
                "SELECT \"VaxID\",MAX(\"Prebuffer\"),MAX(\"Postbuffer\"),MAX(\"EnvironmentImagesNumber\") FROM \"VaxALPR_Arquero\" " +
                "WHERE \"VaxID\" NOT IN (SELECT \"Id\" FROM \"PlateReader\") GROUP BY \"VaxID\"");
            // The INSERT above reads VaxID and the buffer columns, so it must run before these
            // drops. Take two Arquero rows that share VaxID 7, with Prebuffer 2 and 5: MAX gives
            // the new PlateReader row 7 a Prebuffer of 5, and Type takes its default.
            Delete.Column("VaxID").FromTable("VaxALPR_Arquero");
            Delete.Column("Prebuffer").FromTable("VaxALPR_Arquero");
            Delete.Column("Postbuffer").FromTable("VaxALPR_Arquero");
            Delete.Column("EnvironmentImagesNumber").FromTable("VaxALPR_Arquero");
            Rename.Table("VaxALPR_Arquero").To("ArqueroPlateReaders");
        }

        /// <summary>
        /// Execute.WithConnection takes a delegate of connection and transaction. Each of these
        /// wrappers therefore binds one table to its old id column, spelled exactly as that table
        /// spells it.
        /// </summary>
        private void UpdatePlateReadersArquero(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "VaxALPR_Arquero", "VaxID");
        }

        private void UpdatePlateReadersHelix5DB(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "VaxALPR", "VaxID");
        }

        private void UpdatePlateReadersGalrivo(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "Galrivo", "VaxId");
        }

        private void UpdatePlateReadersPostNotifications(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "PostNotification", "VaxId");
        }

        private void UpdatePlateReadersSkidata(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "SkiData", "VialId");
        }

        private void UpdatePlateReadersRalreza(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "Ralreza", "VialId");
        }

        private void UpdatePlateReadersBrilefen(IDbConnection dbcon, IDbTransaction trans)
        {
            UpdatePlateReaders(dbcon, trans, "BrilefenVial", "VialId");
        }

        /// <summary>
        /// Copies each row's old id into PlateReaderId. It reads Id and the named column for every
        /// row, ordered by Id, then sends one parameterized UPDATE per row. Table and column names
        /// cannot be parameters, so they are placed in the SQL as quoted identifiers. PostgreSQL
        /// matches quoted names case-sensitively, which is why callers pass VaxID or VaxId exactly.
        /// </summary>
        private void UpdatePlateReaders(IDbConnection dbcon, IDbTransaction trans, string table, string field)
        {
            var embeddedConverter = new EmbeddedDocumentConverter();

            using (var selectCommand = dbcon.CreateCommand())
            {
                selectCommand.Transaction = trans;
                selectCommand.CommandText =
                    $"SELECT \"Id\",\"{field}\" FROM \"{table}\" ORDER BY \"Id\"";
                // PostgreSQL runs one command at a time on a connection: the rows are read before they are updated.
                var rows = new DataTable();
                using (var source = selectCommand.ExecuteReader()) rows.Load(source);
                using (var reader = rows.CreateDataReader())
                {
                    while (reader.Read())
                    {
                        // Example: a row with Id 3 and VialId 12 ends up with PlateReaderId 12.
                        // GetInt32 throws if either value is NULL, which stops the migration.
                        var id = reader.GetInt32(0);
                        var plateReaderId = reader.GetInt32(1);
                        using (var updateCommand = dbcon.CreateCommand())
                        {
                            updateCommand.Transaction = trans;
                            updateCommand.CommandText =
                                $"UPDATE \"{table}\" SET \"PlateReaderId\" = @Param1 WHERE \"Id\" = @Param2";
                            updateCommand.AddParameter("@Param1", plateReaderId);
                            updateCommand.AddParameter("@Param2", id);
                            updateCommand.ExecuteNonQuery();
                        }
                    }
                }
            }
        }
    }
}
