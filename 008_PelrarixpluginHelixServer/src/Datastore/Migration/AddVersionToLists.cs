/*
 * Migration 18 gives every plate list a Version and a Guid. The columns are first added with
 * empty-string defaults. UpdateLists then fills each existing row with fresh random values, and
 * only after that is Guid made unique.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Newtonsoft.Json;
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(18)]
    public class AddVersionToLists : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("PlateLists")
                .AddColumn("Version").AsString().NotNullable().WithDefaultValue("")
                .AddColumn("Guid").AsString().NotNullable().WithDefaultValue("");
            // This must run before the unique constraint: with two or more lists, every row would
            // otherwise share the empty default and the constraint would fail.
            Execute.WithConnection(UpdateLists);
            Alter.Table("PlateLists").AlterColumn("Guid").AsString().Unique();
        }

        /// <summary>
        /// This runs on the connection and transaction handed over by the migration, and each
        /// command is bound to that transaction, so the reads and updates form one unit.
        /// </summary>
        private void UpdateLists(IDbConnection dbcon, IDbTransaction trans)
        {
            using (var cmd = dbcon.CreateCommand())
            {
                cmd.Transaction = trans;
                cmd.CommandText = "SELECT \"Id\" FROM \"PlateLists\"";
                // All ids are collected first so the reader is closed before any update runs on
                // the same connection.
                var ids = new List<int>();
                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        ids.Add(reader.GetInt32(0));
                    }
                }

                foreach (var id in ids)
                {
                    using (var cmd2 = dbcon.CreateCommand())
                    {
                        cmd2.Transaction = trans;
                        cmd2.CommandText = "UPDATE \"PlateLists\" SET \"Version\" = @Param1, \"Guid\" = @Param2 WHERE \"Id\" = @Param3";
                        // Each value is a new GUID with its hyphens removed, leaving 32 hex
                        // characters; Version and Guid get separate GUIDs.
                        cmd2.AddParameter("@Param1", Guid.NewGuid().ToString().Replace("-", ""));
                        cmd2.AddParameter("@Param2", Guid.NewGuid().ToString().Replace("-", ""));
                        cmd2.AddParameter("@Param3", id);
                        cmd2.ExecuteNonQuery();
                    }
                }
            }
        }
    }
}
