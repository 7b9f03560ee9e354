using System.Data;
using FluentMigrator;
using Marr.Data;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(21)]
    public class Create_actuators_platereader : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("ActuatorPlateReader")
                .WithColumn("PlateReaderId")
                .AsInt32().NotNullable()
                .WithDefaultValue(1)
                .WithColumn("ActuatorIds")
                .AsString().NotNullable()
                .WithDefaultValue("[]");

            Execute.WithConnection(UpdateActuators);
            Delete.Column("ActuatorsId").FromTable("HelixPlateReaders");
        }

        private void UpdateActuators(IDbConnection dbcon, IDbTransaction trans)
        {
            using (IDbCommand dbcmd = dbcon.CreateCommand())
            {
                dbcmd.Transaction = trans;

                dbcmd.CommandText = @"SELECT ""Id"",""PlateReaderId"",""ActuatorsId"" FROM ""HelixPlateReaders""";
                // PostgreSQL runs one command at a time on a connection: the rows are read before they are updated.
                var rows = new DataTable();
                using (var source = dbcmd.ExecuteReader()) rows.Load(source);
                using (IDataReader reader = rows.CreateDataReader())
                {
                    while (reader.Read())
                    {
                        int id = reader.GetInt32(0);
                        int plateReaderType = reader.GetInt32(1);
                        string actuatorIds = reader.GetString(2);

                        if (actuatorIds.IsNotNullOrWhiteSpace() && !actuatorIds.Equals(@"[]",System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            using (IDbCommand dbcmd2 = dbcon.CreateCommand())
                            {
                                dbcmd2.Transaction = trans;

                                dbcmd2.CommandText = @"INSERT INTO ""ActuatorPlateReader"" (""PlateReaderId"", ""ActuatorIds"") VALUES (@Param1, @Param2)";
                                dbcmd2.AddParameter(@"@Param1", plateReaderType);
                                dbcmd2.AddParameter(@"@Param2", actuatorIds);

                                dbcmd2.ExecuteNonQuery();
                            }
                        }
                    }
                }
            }
        }
    }
}
