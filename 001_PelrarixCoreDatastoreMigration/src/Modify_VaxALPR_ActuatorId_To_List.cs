/*
 * Turns the single ActuatorId column of VaxALPR, created by version 12, into the ActuatorsId list
 * column as version 14. It adds the new column, copies each nonzero actuator into a one-element
 * list through the embedded-document converter, and then drops the old column. The steps must stay
 * in this order, or the old values are gone before they are copied.
 */
using FluentMigrator;
using Marr.Data;
using System;
using System.Collections.Generic;
using System.Data;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration modifies the VaxALPR to make actuators association a list of IDs
    /// </summary>
	[FluentMigrator.Migration(14)]
    public class Modify_VaxALPR_ActuatorId_To_List : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // Defaults to an empty string, which is the value that rows with ActuatorId 0 keep.
            Create.Column("ActuatorsId").OnTable("VaxALPR").AsString().NotNullable().WithDefaultValue("");

            // Runs the copy on the migration's connection and transaction, queued between the add
            // and the drop.
            Execute.WithConnection(UpdateActuators);

            Delete.Column("ActuatorId").FromTable("VaxALPR");
        }

        private void UpdateActuators(IDbConnection dbcon, IDbTransaction trans)
        {
            EmbeddedDocumentConverter converter = new EmbeddedDocumentConverter();

            using (IDbCommand cmd = dbcon.CreateCommand())
            {
                cmd.Transaction = trans;

                cmd.CommandText = @"SELECT ""Id"",""ActuatorId"" FROM ""VaxALPR""";
                // PostgreSQL runs one command at a time on a connection: the rows are read before they are updated.
                var rows = new DataTable();
                // The using closes the reader before any update runs.
                using (var source = cmd.ExecuteReader()) rows.Load(source);
                using (IDataReader r = rows.CreateDataReader())
                {
                    while (r.Read())
                    {
                        Int32 id = r.GetInt32(0);
                        Int32 actuatorId = r.GetInt32(1);

                        // 0 is the default from version 12 and means no actuator, so those rows
                        // are skipped. For example, Id 5 with ActuatorId 3 gets ActuatorsId set to
                        // the converter's form of the list [3].
                        if(actuatorId != 0)
                        {
                            using (IDbCommand cmdMod = dbcon.CreateCommand())
                            {
                                cmdMod.Transaction = trans;

                                cmdMod.CommandText = @"UPDATE  ""VaxALPR"" SET ""ActuatorsId"" = @Param1 WHERE ""Id"" = @Param2";
                                List<int> actuatorList = new List<int>();
                                actuatorList.Add(actuatorId);
                                Object actuatorListValue = converter.ToDB(actuatorList);
                                cmdMod.AddParameter("@Param1", actuatorListValue);
                                cmdMod.AddParameter("@Param2", id);
                                cmdMod.ExecuteNonQuery();
                            }
                        }
                    }
                }
            }
        }
    }
}
