/*
 * Adds five nullable integer alarm-type columns to Plates and backfills some of them for plates
 * already marked IsAlarm = 1. After the columns exist, four passes run on the migration's
 * connection and transaction: blacklist, kamikaze, speed, then prowling. Each pass collects plate
 * ids by its own rule and hands them to UpdatePlateStatus, which sets the named column to 1. The
 * kamikaze, speed and prowling passes take zones with the matching Zones flag through GetAllZones,
 * which adds every descendant zone. They then fetch those zones' cameras with GetAllCameras and
 * query Plates one camera at a time.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Pelrarix.Common;
using Serializer = Pelrarix.Common.Serializer;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    /// <summary>
    /// FluentMigrator applies migrations in ascending version order, so this one runs after
    /// versions 33 and 37 in this document.
    /// </summary>
    [FluentMigrator.Migration(38)]
    public class AddAlarmTypes : Pelrarix.Core.Datastore.Migration.Framework.PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // The columns are nullable so that existing rows stay valid, and a plate that no pass
            // matches keeps NULL rather than 0.
            Alter.Table("Plates").AddColumn("KamikazeAlarm").AsInt32().Nullable().AddColumn("SpeedAlarm").AsInt32().Nullable().AddColumn("ProwlingAlarm").AsInt32().Nullable().AddColumn("TimeInZoneAlarm").AsInt32().Nullable().AddColumn("BlacklistAlarm").AsInt32().Nullable();

            // FluentMigrator runs these expressions after the Alter above, so every column the
            // passes write already exists. UpdateBlacklist's "BlacklistAlarm IS NULL" filter
            // therefore matches every alarm plate at this point.
            Execute.WithConnection(UpdateBlacklist);
            Execute.WithConnection(UpdateKamikaze);
            Execute.WithConnection(UpdateSpeed);
            Execute.WithConnection(UpdateProwling);
        }

        /// <summary>
        /// Runs one parameterized UPDATE per id inside the caller's transaction. An empty sequence
        /// runs no statement, and a repeated id only sets the same column to 1 again. The type
        /// argument is placed in the SQL as a column name, so it must be one of the columns added
        /// above.
        /// </summary>
        private void UpdatePlateStatus(IDbConnection dbcon, IDbTransaction trans, IEnumerable<int> plates, String type)
        {
            _logger.Debug($"Updating {plates.Count()} plates");
            String sql = $"UPDATE \"Plates\" SET \"{type}\" = 1 WHERE \"Id\" = @Id";
            foreach (Int32 plateId in plates)
            {
                using (IDbCommand command = dbcon.CreateCommand())
                {
                    command.Transaction = trans;
                    command.CommandText = sql;
                    command.AddParameter("@Id", plateId);
                    command.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Reads one level of the zone hierarchy, meaning the rows whose ParentZoneId equals
        /// zoneId, with the per-zone limits the passes need. The four columns are read with
        /// GetInt32, so each must hold a non-null integer.
        /// </summary>
        private List<Zone> GetDirectChildZones(IDbConnection dbcon, IDbTransaction trans, Int32 zoneId)
        {
            List<Zone> zones = new List<Zone>();

            using (IDbCommand command = dbcon.CreateCommand())
            {
                command.Transaction = trans;
                command.CommandText = $"SELECT \"Id\",\"SpeedLimit\",\"ProwlingTimesDetected\",\"ProwlingMinutes\" from \"Zones\" WHERE \"ParentZoneId\" = {zoneId}";
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Int32 zoneId2 = reader.GetInt32(0);
                        Int32 speedLimit = reader.GetInt32(1);
                        Int32 prowlingTimes = reader.GetInt32(2);
                        Int32 prowlingMinutes = reader.GetInt32(3);
                        zones.Add(new Zone() { Id = zoneId2, SpeedLimit = speedLimit, ProwlingTimesDetected = prowlingTimes, ProwlingMinutes = prowlingMinutes });
                    }
                }
            }

            return zones;
        }

        /// <summary>
        /// Recursively collects every descendant of zoneId: direct children first, then their
        /// descendants appended after them. Example: zone 1 with children 2 and 3, where 2 has
        /// child 4, gives [2, 3, 4]. A zone with no children ends the recursion with an empty list.
        /// </summary>
        private List<Zone> GetAllChildZones(IDbConnection dbcon, IDbTransaction trans, Int32 zoneId)
        {
            List<Zone> zones = GetDirectChildZones(dbcon, trans, zoneId);
            if (zones.Count == 0)
            {
                return zones;
            }

            List<Zone> childZones = new List<Zone>();
            foreach (Zone zone in zones)
            {
                childZones.AddRange(GetAllChildZones(dbcon, trans, zone.Id));
            }
            zones.AddRange(childZones);
            return zones;
        }

        /// <summary>
        /// The condition is a raw SQL fragment placed after WHERE. The matching zones are extended
        /// with all their descendants, so a child zone counts as enabled under an enabled parent
        /// even when its own flag is not set. Each zone still carries its own SpeedLimit and
        /// prowling values.
        /// </summary>
        private List<Zone> GetAllZones(IDbConnection dbcon, IDbTransaction trans, String condition)
        {
            List<Zone> zones = new List<Zone>();

            using (IDbCommand command = dbcon.CreateCommand())
            {
                command.Transaction = trans;
                command.CommandText = $"SELECT \"Id\",\"SpeedLimit\",\"ProwlingTimesDetected\",\"ProwlingMinutes\" FROM \"Zones\" WHERE {condition}";
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Int32 zoneId = reader.GetInt32(0);
                        Int32 speedLimit = reader.GetInt32(1);
                        Int32 prowlingTimes = reader.GetInt32(2);
                        Int32 prowlingMinutes = reader.GetInt32(3);
                        zones.Add(new Zone() { Id = zoneId, SpeedLimit = speedLimit, ProwlingTimesDetected = prowlingTimes, ProwlingMinutes = prowlingMinutes });
                    }
                }
            }

            List<Zone> childZones = new List<Zone>();
            foreach (Zone zone in zones)
            {
                childZones.AddRange(GetAllChildZones(dbcon, trans, zone.Id));
            }
            zones.AddRange(childZones);
            // Removes duplicates when a zone matches the condition and is also a descendant of
            // another match, keeping the first occurrence. Example: [1, 2] plus the descendants
            // [2] of zone 1 becomes [1, 2].
            return zones.GroupBy(z => z.Id).Select(g => g.First()).ToList();
        }

        /// <summary>
        /// The condition is again inserted verbatim after WHERE. The stored integer is cast
        /// straight to VehicleDirection, so the stored values follow that enum's numbering.
        /// </summary>
        private List<Camera> GetAllCameras(IDbConnection dbcon, IDbTransaction trans, String condition)
        {
            List<Camera> cameras = new List<Camera>();

            using (IDbCommand command = dbcon.CreateCommand())
            {
                command.Transaction = trans;
                command.CommandText = $"SELECT \"Id\",\"ZoneId\",\"ExpectedDirection\" FROM \"Cameras\" WHERE {condition}";
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Int32 cameraId = reader.GetInt32(0);
                        Int32 zoneId = reader.GetInt32(1);
                        VehicleDirection dir = (VehicleDirection)reader.GetInt32(2);
                        cameras.Add(new Camera() { Id = cameraId, ZoneId = zoneId, ExpectedDirection = dir });
                    }
                }
            }

            return cameras;
        }

        /// <summary>
        /// A plate gets KamikazeAlarm when its camera is in an enabled zone, the camera has a
        /// non-zero ExpectedDirection, and the plate's stored ExpectedDirection differs from the
        /// camera's.
        /// </summary>
        private void UpdateKamikaze(IDbConnection dbcon, IDbTransaction trans)
        {
            List<Zone> zones = GetAllZones(dbcon, trans, "\"KamikazeAlarm\" = 1");
            List<Camera> cameras = GetAllCameras(dbcon, trans, "\"ExpectedDirection\" <> 0");
            List<Int32> zonesIds = zones.Select(z => z.Id).ToList();
            var activeCameras = cameras.Where(c => zonesIds.Contains(c.ZoneId)).ToList();

            List<Int32> ids = new List<int>();
            foreach (Camera camera in activeCameras)
            {
                using (IDbCommand command = dbcon.CreateCommand())
                {
                    command.Transaction = trans;
                    command.CommandText = $"SELECT \"Id\" FROM \"Plates\" WHERE \"IsAlarm\" = 1 AND \"CameraId\" = {camera.Id} AND \"ExpectedDirection\" <> {(Int32)camera.ExpectedDirection}";
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            Int32 id = reader.GetInt32(0);
                            ids.Add(id);
                        }
                    }
                }
            }

            UpdatePlateStatus(dbcon, trans, ids, "KamikazeAlarm");
            _logger.Debug("Updated Kamikaze alarms");
        }

        private void UpdateSpeed(IDbConnection dbcon, IDbTransaction trans)
        {
            // Cameras are fetched zone by zone, so each camera's ZoneId is the Id of some zone in
            // this list.
            List<Zone> zones = GetAllZones(dbcon, trans, "\"SpeedAlarm\" = 1");
            List<Camera> cameras = new List<Camera>();
            foreach (Zone zone in zones)
            {
                cameras.AddRange(GetAllCameras(dbcon, trans, $"\"ZoneId\" = {zone.Id}"));
            }

            List<Int32> ids = new List<int>();
            foreach (Camera camera in cameras)
            {
                // The zone list is deduplicated by Id, and each camera came from one of those ids,
                // so this lookup finds exactly one zone.
                Zone zone = zones.Where(z => z.Id == camera.ZoneId).SingleOrDefault();
                using (IDbCommand command = dbcon.CreateCommand())
                {
                    command.Transaction = trans;
                    // The comparison is inclusive. With a SpeedLimit of 50, a plate recorded at 50
                    // is flagged and one at 49 is not.
                    command.CommandText = $"SELECT \"Id\" FROM \"Plates\" WHERE \"IsAlarm\" = 1 AND \"CameraId\" = {camera.Id} AND \"Speed\" >= {zone.SpeedLimit}";
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            Int32 id = reader.GetInt32(0);
                            ids.Add(id);
                        }
                    }
                }
            }

            UpdatePlateStatus(dbcon, trans, ids, "SpeedAlarm");
            _logger.Debug("Updated speed alarms");
        }

        private void UpdateBlacklist(IDbConnection dbcon, IDbTransaction trans)
        {
            List<Int32> alarms = new List<int>();
            using (IDbCommand command = dbcon.CreateCommand())
            {
                command.Transaction = trans;
                // AlarmListIds holds a JSON array of integer ids. A plate is treated as
                // blacklisted when that array is non-empty, so a stored "[]" is not flagged.
                command.CommandText = "SELECT \"Id\", \"AlarmListIds\" FROM \"Plates\" WHERE \"IsAlarm\" = 1 AND \"BlacklistAlarm\" IS NULL";
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        try
                        {
                            Int32 id = reader.GetInt32(0);
                            List<Int32> alarmIds = Serializer.Json.Deserialize<List<Int32>>(reader.GetString(1));
                            if (alarmIds.Count > 0)
                            {
                                alarms.Add(id);
                            }
                        }
                        catch (Exception ex)
                        {
                            _logger.Error(ex, "Error updating item");
                        }
                    }
                }
            }

            UpdatePlateStatus(dbcon, trans, alarms, "BlacklistAlarm");
            _logger.Debug("Updated blacklist alarms");
        }

        /// <summary>
        /// For each prowling-enabled zone, checks every alarm plate seen by that zone's cameras. A
        /// plate is flagged when the same PlateNumber appears in that zone at least
        /// ProwlingTimesDetected times within the preceding ProwlingMinutes window.
        /// </summary>
        private void UpdateProwling(IDbConnection dbcon, IDbTransaction trans)
        {
            List<Zone> zones = GetAllZones(dbcon, trans, "\"ProwlingAlarm\" = 1");

            UtcConverter converter = new UtcConverter();

            List<Plate> ids = new List<Plate>();
            foreach (Zone zone in zones)
            {
                List<Camera> cameras = GetAllCameras(dbcon, trans, $"\"ZoneId\" = {zone.Id}");
                List<Plate> alarms = new List<Plate>();
                foreach (Camera camera in cameras)
                {
                    using (IDbCommand command = dbcon.CreateCommand())
                    {
                        command.Transaction = trans;
                        command.CommandText = $"SELECT \"Id\",\"TakenOn\",\"PlateNumber\" FROM \"Plates\" WHERE \"IsAlarm\" = 1 AND \"CameraId\" = {camera.Id}";
                        using (IDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                Int32 id = reader.GetInt32(0);
                                // TakenOn is read through UtcConverter rather than GetDateTime, so
                                // the stored value is turned into a DateTime by that converter.
                                DateTime takenOn = (DateTime)converter.FromDB(null, reader.GetValue(1));
                                String plate = reader.GetString(2);
                                alarms.Add(new Plate() { Id = id, TakenOn = takenOn, PlateNumber = plate });
                            }
                        }
                    }
                }

                // Both window bounds are inclusive. Example: ProwlingMinutes 30 with TakenOn at
                // minute 90 counts readings from minute 60 through minute 90.
                String sql = "SELECT COUNT(*) FROM \"Plates\" WHERE \"PlateNumber\" = @Param1 AND \"ZoneId\" = @Param2 AND \"TakenOn\" >= @Param3 AND \"TakenOn\" <= @Param4";

                _logger.Debug($"Checking prowling for {alarms.Count} plates");
                Int64 counter = 0;
                foreach (Plate alarm in alarms)
                {
                    counter++;
                    // Both bounds are converted to UTC before binding, so the window is compared
                    // in UTC.
                    DateTime from = alarm.TakenOn.ToUniversalTime().AddMinutes(-zone.ProwlingMinutes);
                    DateTime to = alarm.TakenOn.ToUniversalTime();
                    using (IDbCommand command = dbcon.CreateCommand())
                    {
                        command.Transaction = trans;
                        command.CommandText = sql;
                        command.AddParameter("@Param1", alarm.PlateNumber);
                        command.AddParameter("@Param2", zone.Id);
                        command.AddParameter("@Param3", from);
                        command.AddParameter("@Param4", to);
                        Int64 res = (Int64)command.ExecuteScalar();
                        // The count comes from the full Plates table, not only from alarm plates.
                        // With ProwlingTimesDetected 3, a count of 3 flags the plate and 2 does
                        // not.
                        if (res >= zone.ProwlingTimesDetected)
                        {
                            ids.Add(alarm);
                        }
                    }

                    // Logs progress every 100 plates checked, together with the running number of
                    // flagged plates.
                    if (counter % 100 == 0)
                    {
                        _logger.Debug($"Prowling check: {counter} - {ids.Count}");
                    }
                }

                UpdatePlateStatus(dbcon, trans, ids.Select(p => p.Id), "ProwlingAlarm");
                _logger.Debug("Updated prowling alarms");
            }
        }
    }
}
