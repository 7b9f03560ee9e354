using FluentMigrator.Runner;
using FluentMigrator.Runner.Initialization;
using Microsoft.Extensions.DependencyInjection;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Migration.Framework;
using Xunit;

namespace Pelrarix.Framework.Tests
{
    public class MigrationTests
    {
        [Fact]
        public void Core_database_with_rows_of_version_13_moves_them_on_upgrade()
        {
            const string database = "pelrarix_fw_upgrade";
            TestDb.Drop(database);
            var builder = TestDb.Builder(database);
            TestDb.Scalar("postgres", "CREATE DATABASE " + database);
            using (var services = new ServiceCollection().AddFluentMigratorCore()
                       .ConfigureRunner(r => r.AddPostgres92().WithGlobalConnectionString(builder.ConnectionString).ScanIn(typeof(DbFactory).Assembly).For.Migrations())
                       .Configure<TypeFilterOptions>(o => o.Namespace = "Pelrarix.Core.Datastore.Migration")
                       .BuildServiceProvider(false))
            {
                var runner = services.GetRequiredService<IMigrationRunner>();
                runner.MigrateUp(13);
                TestDb.Scalar(database, "INSERT INTO \"VaxALPR\" (\"VaxID\",\"HelixSystemId\",\"FineLegalCode\",\"ActuatorId\",\"Prebuffer\",\"Postbuffer\",\"EnvironmentImagesNumber\") VALUES (7,1,'x',3,1,2,3)");
                TestDb.Scalar(database, "INSERT INTO \"PostNotification\" (\"VaxId\",\"Host\",\"Port\",\"Path\",\"CameraId\") VALUES (7,'h',80,'/p','c')");
                // An Arquero reader of version 15, with buffers and no Helix reader row.
                runner.MigrateUp(15);
                TestDb.Scalar(database, "INSERT INTO \"VaxALPR_Arquero\" (\"VaxID\",\"ArqueroSystemId\",\"Prebuffer\",\"Postbuffer\",\"EnvironmentImagesNumber\") VALUES (9,1,4,5,6)");
            }

            new DbFactory().Create(builder, MigrationType.Main, "Pelrarix.Core.Datastore.Migration", "Pelrarix.Core", "Main");

            Assert.Equal("7/PCPelrarixReader/1/2/3,9/PCPelrarixReader/4/5/6", TestDb.Scalar(database, "SELECT string_agg(\"Id\"||'/'||\"Type\"||'/'||\"Prebuffer\"||'/'||\"Postbuffer\"||'/'||\"EnvironmentImagesNumber\", ',' ORDER BY \"Id\") FROM \"PlateReader\""));
            Assert.Equal(7, TestDb.Scalar(database, "SELECT \"PlateReaderId\" FROM \"HelixPlateReaders\""));
            Assert.Equal("7/[3]/1", TestDb.Scalar(database, "SELECT \"PlateReaderId\"||'/'||\"ActuatorIds\"||'/'||\"EventType\" FROM \"ActuatorPlateReader\""));
            Assert.Equal(7, TestDb.Scalar(database, "SELECT \"PlateReaderId\" FROM \"PostNotification\""));
        }
    }
}
