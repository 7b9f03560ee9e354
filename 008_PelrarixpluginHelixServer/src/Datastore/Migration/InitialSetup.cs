/*
 * A FluentMigrator migration that builds the first schema of the main database: settings, users,
 * time frames, schedules, zones, cameras, images, plate reads, authorizations, plate lists and
 * list items. FluentMigrator records applied version numbers and runs pending ones in ascending
 * order, so version 1 comes before any later migration. The log database gets nothing from it.
 * Tables refer to each other only through plain Int32 id columns or strings of ids, with no
 * foreign keys declared, so application code must keep those references consistent.
 */
using System;
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(1)]
    public class InitialSetup : PelrarixMigrationBase
    {
        /// <summary>
        /// Left empty, so this version creates no objects in the log database.
        /// </summary>
        protected override void LogDbUpgrade()
        {

        }

        protected override void MainDbUpgrade()
        {
            // Key is unique and not null, so each setting name can be stored once; Value may be
            // null.
            Create.TableForModel("Config")
                .WithColumn("Key").AsString().NotNullable().Unique()
                .WithColumn("Value").AsString();

            // Identifier and ApiKey are both unique, so two users cannot share either. Active
            // defaults to 1, so an insert that omits it yields an active user. DeletedOn is the
            // only column here that may be left null.
            Create.TableForModel("Users")
                .WithColumn("Identifier").AsString().NotNullable().Unique()
                .WithColumn("Username").AsString().NotNullable()
                .WithColumn("Password").AsString().NotNullable()
                .WithColumn("Active").AsInt32().NotNullable().WithDefaultValue(1)
                .WithColumn("DeletedOn").AsDateTime().Nullable()
                .WithColumn("ApiKey").AsString().NotNullable().Unique()
                .WithColumn("Claims").AsString().NotNullable();

            // Every column is a non-null Int32 or string with no default, so each insert must
            // supply all of them. IgnoreYear is a flag held as an integer.
            Create.TableForModel("TimeFrames")
                .WithColumn("Description").AsString().NotNullable()
                .WithColumn("IgnoreYear").AsInt32().NotNullable()
                .WithColumn("StartYear").AsInt32().NotNullable()
                .WithColumn("StopYear").AsInt32().NotNullable()
                .WithColumn("StartDay").AsInt32().NotNullable()
                .WithColumn("StopDay").AsInt32().NotNullable()
                .WithColumn("StartHour").AsInt32().NotNullable()
                .WithColumn("StopHour").AsInt32().NotNullable()
                .WithColumn("StartMinute").AsInt32().NotNullable()
                .WithColumn("StopMinute").AsInt32().NotNullable()
                .WithColumn("DaysOfWeek").AsString().NotNullable()
                .WithColumn("Months").AsString().NotNullable();

            // TimeFrameIds keeps the linked time frame ids in one string instead of a join table,
            // so the database cannot index or check them.
            Create.TableForModel("Schedules")
                .WithColumn("Description").AsString().NotNullable()
                .WithColumn("ActiveFrom").AsDateTime().NotNullable()
                .WithColumn("ActiveUntil").AsDateTime().NotNullable()
                .WithColumn("Global").AsInt32().NotNullable()
                .WithColumn("TimeFrameIds").AsString().NotNullable();

            // ParentZoneId is not nullable, so a zone with no parent still needs some value
            // written. Flags such as InheritSchedules are stored as Int32.
            Create.TableForModel("Zones")
                .WithColumn("Name").AsString().NotNullable()
                .WithColumn("Active").AsInt32().NotNullable()
                .WithColumn("DeletedOn").AsDateTime().Nullable()
                .WithColumn("ScheduleIds").AsString().NotNullable()
                .WithColumn("InheritSchedules").AsInt32().NotNullable()
                .WithColumn("ParentZoneId").AsInt32().NotNullable()
                .WithColumn("UserIds").AsString().NotNullable();

            // PlateReaderId may be null, while ZoneId is required; both, with Name and Address,
            // are indexed for lookups.
            Create.TableForModel("Cameras")
                .WithColumn("PlateReaderId").AsInt32().Nullable().Indexed()
                .WithColumn("Name").AsString().NotNullable().Indexed()
                .WithColumn("Type").AsInt32().NotNullable()
                .WithColumn("Active").AsInt32().NotNullable()
                .WithColumn("Address").AsString().Nullable().Indexed()
                .WithColumn("Latitude").AsDouble().Nullable()
                .WithColumn("Longitude").AsDouble().Nullable()
                .WithColumn("DeletedOn").AsDateTime().Nullable()
                .WithColumn("ZoneId").AsInt32().NotNullable().Indexed();

            // PlateId defaults to 0 and is indexed, so an image can be inserted before any plate
            // row is linked to it. Protected also defaults to 0.
            Create.TableForModel("Images")
                .WithColumn("Timestamp").AsDateTime().NotNullable()
                .WithColumn("IsEnvironment").AsInt32().NotNullable()
                .WithColumn("Path").AsString().Nullable()
                .WithColumn("Protected").AsInt32().NotNullable().WithDefaultValue(0)
                .WithColumn("CameraId").AsInt32().NotNullable().Indexed()
                .WithColumn("PlateId").AsInt32().NotNullable().WithDefaultValue(0).Indexed();

            // Keeps both PlateNumber and OriginalPlateNumber, and both Country and
            // OriginalCountry; only the first of each pair is indexed. ImageIds is a string of
            // ids, mirroring Images.PlateId in the other direction.
            Create.TableForModel("Plates")
                .WithColumn("CameraId").AsInt32().NotNullable().Indexed()
                .WithColumn("ZoneId").AsInt32().NotNullable().Indexed()
                .WithColumn("Latitude").AsDouble().Nullable().Indexed()
                .WithColumn("Longitude").AsDouble().Nullable().Indexed()
                .WithColumn("PlateNumber").AsString().NotNullable().Indexed()
                .WithColumn("OriginalPlateNumber").AsString().NotNullable()
                .WithColumn("Country").AsString().NotNullable().Indexed()
                .WithColumn("OriginalCountry").AsString().NotNullable()
                .WithColumn("TakenOn").AsDateTime().NotNullable().Indexed()
                .WithColumn("Status").AsInt32().NotNullable().Indexed()
                .WithColumn("Direction").AsInt32().NotNullable()
                .WithColumn("Speed").AsInt32().NotNullable()
                .WithColumn("Confidence").AsInt32().NotNullable()
                .WithColumn("ImageIds").AsString().NotNullable()
                .WithColumn("AvgDigitsHeight").AsDouble().NotNullable()
                .WithColumn("MultiplateRate").AsInt32().NotNullable()
                .WithColumn("PlatePosition").AsString().NotNullable()
                .WithColumn("ProcessingTimeOCR").AsDouble().NotNullable()
                .WithColumn("Signaled").AsInt32().NotNullable();

            // ActiveFrom and ActiveUntil are indexed, which supports range queries on the validity
            // period. ZoneIds and ZoneSchedules are stored as strings.
            Create.TableForModel("Authorizations")
                .WithColumn("Plate").AsString().NotNullable().Indexed()
                .WithColumn("ActiveFrom").AsDateTime().NotNullable().Indexed()
                .WithColumn("ActiveUntil").AsDateTime().NotNullable().Indexed()
                .WithColumn("RequestedOn").AsDateTime().NotNullable()
                .WithColumn("ZoneIds").AsString().NotNullable()
                .WithColumn("ZoneSchedules").AsString().NotNullable();

            // Unlike the ZoneId columns on Cameras and Plates, this one has no index.
            Create.TableForModel("PlateLists")
                .WithColumn("Name").AsString().NotNullable()
                .WithColumn("Type").AsInt32().NotNullable()
                .WithColumn("Color").AsString().NotNullable()
                .WithColumn("Description").AsString().Nullable()
                .WithColumn("ZoneId").AsInt32().NotNullable();

            // ListId and the date range are indexed, but Plate is not.
            Create.TableForModel("ListItems")
                .WithColumn("Plate").AsString().NotNullable()
                .WithColumn("ListId").AsInt32().NotNullable().Indexed()
                .WithColumn("ActiveFrom").AsDateTime().NotNullable().Indexed()
                .WithColumn("ActiveUntil").AsDateTime().NotNullable().Indexed()
                .WithColumn("Description").AsString().NotNullable()
                .WithColumn("Comments").AsString().Nullable();



        }
    }
}
