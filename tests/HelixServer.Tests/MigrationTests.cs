using FluentMigrator.Runner;
using FluentMigrator.Runner.Initialization;
using Microsoft.Extensions.DependencyInjection;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Migration.Framework;
using Pelrarix.Framework.Tests;
using Xunit;

namespace HelixServer.Tests
{
    public class MigrationTests
    {
        private const string Database = "pelrarix_helix_upgrade";

        private static void MigrateUpTo(long version)
        {
            using (var services = new ServiceCollection().AddFluentMigratorCore()
                       .ConfigureRunner(r => r.AddPostgres92().WithGlobalConnectionString(TestDb.Builder(Database).ConnectionString)
                           .ScanIn(typeof(Pelrarix.plugin.HelixServer.Datastore.HelixDbFactory).Assembly).For.Migrations())
                       .AddSingleton(new MigrationContext(MigrationType.Auto))
                       .BuildServiceProvider(false))
            {
                services.GetRequiredService<IMigrationRunner>().MigrateUp(version);
            }
        }

        [Fact]
        public void Database_with_rows_of_old_versions_is_upgraded()
        {
            TestDb.Drop(Database);
            TestDb.Scalar("postgres", "CREATE DATABASE " + Database);
            const string plate = "INSERT INTO \"Plates\" (\"Signaled\",\"CameraId\",\"ZoneId\",\"Speed\",\"Confidence\",\"AvgDigitsHeight\",\"MultiplateRate\",\"ProcessingTimeOCR\",\"TakenOn\",\"Status\",\"Direction\",\"PlateNumber\",\"OriginalPlateNumber\",\"Country\",\"OriginalCountry\"";
            MigrateUpTo(3);
            TestDb.Scalar(Database, plate + ",\"PlatePosition\",\"ImageIds\") VALUES (0,1,1,0,90,20,0,5,now(),0,0,'OLD1','OLD1','es','es','10,10,50,20','[5,6]')");
            MigrateUpTo(17);
            TestDb.Scalar(Database, "INSERT INTO \"PlateLists\" (\"Type\",\"ZoneId\",\"Name\",\"Color\") VALUES (0,1,'Stolen','#ff0000')");
            MigrateUpTo(37);
            TestDb.Scalar(Database, "INSERT INTO \"Zones\" (\"Id\",\"Active\",\"InheritSchedules\",\"ParentZoneId\",\"Name\",\"ScheduleIds\",\"UserIds\",\"ProwlingAlarm\",\"SpeedAlarm\",\"SpeedLimit\") VALUES (10,1,0,0,'Site','[]','[]',1,1,200),(11,1,0,10,'Road','[]','[]',0,1,120)");
            TestDb.Scalar(Database, "INSERT INTO \"Cameras\" (\"Id\",\"Type\",\"Active\",\"ZoneId\",\"Name\") VALUES (10,0,1,11,'Road camera')");
            TestDb.Scalar(Database, plate + ",\"IsAlarm\") VALUES (0,10,11,150,90,20,0,5,now(),0,0,'FAST1','FAST1','es','es',1)");

            new DbFactory().Create(TestDb.Builder(Database), MigrationType.Auto, null, "Pelrarix.plugin.HelixServer", "Helix6");

            Assert.Equal("5/[6]", TestDb.Scalar(Database, "SELECT \"OcrImageId\"||'/'||\"EnvImageIds\" FROM \"Plates\" WHERE \"PlateNumber\" = 'OLD1'"));
            Assert.Equal("32/32", TestDb.Scalar(Database, "SELECT length(\"Version\")||'/'||length(\"Guid\") FROM \"PlateLists\""));
            Assert.Equal("1/0", TestDb.Scalar(Database, "SELECT \"SpeedAlarm\"||'/'||coalesce(\"ProwlingAlarm\", 0) FROM \"Plates\" WHERE \"PlateNumber\" = 'FAST1'"));
        }
    }
}
