using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using Pelrarix.Core.Jobs;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.plugin.Actuators;
using Pelrarix.plugin.HelixServer.Managers;
using Pelrarix.plugin.HelixServer.Services.Aforos;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Sections;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Xunit;

namespace HelixServer.Processing.Tests
{
    [Collection("Processing")]
    public class ProcessingTests
    {
        private const int Closer = 1, Farther = 2;
        private static int _schedulerRuns;
        private readonly ProcessingHost _host;

        public ProcessingTests(ProcessingHost host)
        {
            _host = host;
        }

        private void Config(params (string Key, object Value)[] values)
        {
            _host.Resolve<IHelixConfigService>().SaveConfigDictionary(values.ToDictionary(v => v.Key, v => v.Value));
        }

        private async Task<Zone> Zone(string name, Action<Zone> set = null)
        {
            var zone = new Zone { Name = name, Active = true, ScheduleIds = new List<int>(), UserIds = new List<int>() };
            set?.Invoke(zone);
            return await _host.Resolve<IZoneService>().AddAsync(zone);
        }

        private async Task<Camera> Camera(int zoneId, int plateReaderId, CameraType type = CameraType.Reader, VehicleDirection expected = VehicleDirection.Unknown)
        {
            return await _host.Resolve<ICameraService>().AddAsync(new Camera
            {
                Name = type + " " + plateReaderId, ZoneId = zoneId, PlateReaderId = plateReaderId, Type = type, Active = true, ReportType = ReportType.Both, ExpectedDirection = expected,
                Latitude = 41.5, Longitude = 2.25
            });
        }

        private int Actuator(int plateReaderId, ActuatorType eventType, ModbusServer adam)
        {
            var actuator = _host.Resolve<IActuatorService>().AddAsync(new Actuator { Type = "Adam6050Controller", IP = "127.0.0.1", Port = adam.Port, User = "", Password = "", State = 1 }).Result;
            _host.Resolve<IActuatorPlateReaderService>().AddAsync(new ActuatorPlateReader { PlateReaderId = plateReaderId, EventType = eventType, ActuatorIds = new List<int> { actuator.Id } }).Wait();
            return actuator.Id;
        }

        private void Read(string number, int plateReaderId, DateTime takenOn, int direction = 0, bool images = false)
        {
            _host.Publish(new PlateReadedEvent(ProcessingHost.Plate(number, takenOn, direction, images), plateReaderId));
        }

        private static string PlateSql(string number, string columns)
        {
            return "SELECT string_agg(" + columns + ", ',' ORDER BY \"TakenOn\") FROM \"Plates\" WHERE \"PlateNumber\" = '" + number + "'";
        }

        private static void AssertSoon(object expected, string sql)
        {
            ProcessingHost.WaitFor(() => Equals(expected, ProcessingHost.Sql(sql)));
            Assert.Equal(expected, ProcessingHost.Sql(sql));
        }

        /// <summary>Runs every scheduled task once, as the framework's scheduler does when their intervals have passed.</summary>
        private void RunScheduledTasks()
        {
            _host.Resolve<Scheduler>().Trigger(DateTime.UtcNow.AddDays(2 * ++_schedulerRuns));
        }

        [Fact]
        public async Task A_plate_read_is_stored_with_its_images()
        {
            Config(("ImagePath", _host.ImageFolder), ("SavePlateImages", true));
            var zone = await Zone("Entrance");
            var reader = await Camera(zone.Id, 101);
            var environment = await Camera(zone.Id, 101, CameraType.Environment);

            Read("1111AAA", 101, DateTime.Now, Closer, true);

            AssertSoon("1111AAA/" + reader.Id + "/" + zone.Id + "/1/1/41.5/2.25", PlateSql("1111AAA", "\"PlateNumber\"||'/'||\"CameraId\"||'/'||\"ZoneId\"||'/'||\"Direction\"||'/'||jsonb_array_length(\"EnvImageIds\"::jsonb)||'/'||\"Latitude\"||'/'||\"Longitude\""));
            var images = ProcessingHost.Sql("SELECT string_agg(i.\"CameraId\"||' '||i.\"Path\"||' '||coalesce(i.\"SmallPlatePath\", '-'), ',' ORDER BY i.\"CameraId\") FROM \"Images\" i JOIN \"Plates\" p ON p.\"Id\" = i.\"PlateId\" WHERE p.\"PlateNumber\" = '1111AAA'").ToString().Split(',').Select(i => i.Split(' ')).ToList();
            Assert.Equal(new[] { reader.Id.ToString(), environment.Id.ToString() }, images.Select(i => i[0]));
            Assert.All(images.SelectMany(i => i.Skip(1)).Where(p => p != "-"), p => Assert.True(File.Exists(p) && p.StartsWith(_host.ImageFolder)));
            Assert.Equal("-", images[1][2]);
            Assert.Equal((116, 46), Size(images[0][2]));
        }

        private static (int, int) Size(string jpeg)
        {
            using (var bitmap = new System.Drawing.Bitmap(jpeg)) return (bitmap.Width, bitmap.Height);
        }

        [Fact]
        public async Task A_blacklisted_plate_raises_the_alarm_mails_its_users_in_their_language_and_reaches_the_actuators()
        {
            using (var smtp = new SmtpSink())
            using (var adam = new ModbusServer())
            {
                Config(("SendEmailAlerts", true), ("SmtpHost", "127.0.0.1"), ("SmtpPort", smtp.Port), ("SmtpUsername", "helix"), ("SmtpPassword", "secret"),
                       ("BlacklistAlertEmailBody", "$platenumber$ $direction$ $description$ $hitcount$"), ("BlacklistLevenshteinDistance", 1));
                var users = _host.Resolve<IUserService>();
                var english = await users.AddAsync(new User { Username = "guard", Password = "x", Claims = new List<string> { "Basic" }, Email = "guard@example.com", Language = "en" });
                var catalan = await users.AddAsync(new User { Username = "vigilant", Password = "x", Claims = new List<string> { "Basic" }, Email = "vigilant@example.com", Language = "ca" });
                var zone = await Zone("Blacklisted");
                await Camera(zone.Id, 102);
                var list = await _host.Resolve<IPlateListService>().AddAsync(new PlateList
                {
                    Name = "Stolen", Type = ListType.Blacklist, Color = System.Drawing.Color.Red, ZoneId = zone.Id, OwnerId = 1, UserIds = new List<int> { english.Id, catalan.Id }
                });
                var item = await _host.Resolve<IListItemService>().AddAsync(new ListItem { ListId = list.Id, Plate = "6666BBB", Description = "stolen van", Comments = "", ActiveFrom = DateTime.UtcNow.AddDays(-1), ActiveUntil = DateTime.UtcNow.AddDays(1) });
                Actuator(102, ActuatorType.Blacklist, adam);

                Read("6666BBX", 102, DateTime.Now, Closer);

                AssertSoon("1/1/[" + list.Id + "]", PlateSql("6666BBX", "\"IsAlarm\"||'/'||\"BlacklistAlarm\"||'/'||\"AlarmListIds\""));
                AssertSoon(1, "SELECT \"HitCount\" FROM \"ListItems\" WHERE \"Id\" = " + item.Id);
                ProcessingHost.WaitFor(() => smtp.Messages.Count == 2 && adam.Coils[16]);
                Assert.Equal((2, true), (smtp.Messages.Count, adam.Coils[16]));
                var mails = smtp.Messages.OrderBy(m => m).ToList();
                Assert.Contains("<guard@example.com>", mails[0]);
                Assert.Contains("6666BBX getting closer stolen van 1", mails[0]);
                Assert.Contains("<vigilant@example.com>", mails[1]);
                Assert.Contains("6666BBX apropant-se stolen van 1", mails[1]);
            }
        }

        [Fact]
        public async Task Pushbullet_stays_off_without_its_licence_and_behind_the_check_uploads_the_image_and_prepares_a_push_per_device()
        {
            using (var pushbullet = new HttpSink())
            {
                pushbullet.Answer = path => path == "/v2/upload-request"
                    ? (200, "{\"file_name\":\"file.jpg\",\"file_type\":\"image/jpeg\",\"file_url\":\"" + pushbullet.Url + "/files/file.jpg\",\"upload_url\":\"" + pushbullet.Url + "/upload\"}")
                    : (204, "");
                typeof(PushbulletService).GetField("PUSHBULLET_URL", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, pushbullet.Url + "/v2");
                var service = _host.Resolve<PushbulletService>();
                var image = Path.Combine(_host.ImageFolder, "push.jpg");
                Directory.CreateDirectory(_host.ImageFolder);
                File.WriteAllBytes(image, new byte[] { 0xFF, 0xD8, 1, 2, 3 });

                await service.SendNotification("key", null, "title", "body", image);
                Assert.Null(await service.GetDevices("key"));
                Assert.Empty(pushbullet.Requests);

                var prepare = typeof(PushbulletService).GetMethod("PreparePushRequests", BindingFlags.NonPublic | BindingFlags.Instance);
                var pushes = await (Task<List<PushRequest>>)prepare.Invoke(service, new object[] { "key", new List<string> { "phone", "tablet" }, "title", "body", image });

                Assert.Equal(new[] { "phone", "tablet" }, pushes.Select(p => p.device_iden));
                Assert.All(pushes, p => Assert.Equal((PushTypes.file, pushbullet.Url + "/files/file.jpg", "title", "body"), (p.type, p.file_url, p.title, p.body)));
                var requests = pushbullet.Requests.Select(r => $"{r.Method} {r.Path} {r.Headers} {r.Body}").ToList();
                Assert.Equal(2, requests.Count);
                Assert.StartsWith("POST /v2/upload-request", requests[0]);
                Assert.Contains("Access-Token: key", requests[0]);
                Assert.StartsWith("POST /upload", requests[1]);
                Assert.Contains("filename=\"file.jpg\"", requests[1]);
            }
        }

        [Fact]
        public async Task A_plate_is_authorized_by_the_schedule_and_time_frame_of_its_zone_and_opens_the_actuators()
        {
            using (var adam = new ModbusServer())
            {
                var frame = await _host.Resolve<ITimeFrameService>().AddAsync(new TimeFrame
                {
                    Description = "Day shift", IgnoreYear = true, StartDay = 1, StopDay = 31, StartHour = 7, StartMinute = 30, StopHour = 18, StopMinute = 15,
                    Months = Enumerable.Range(1, 12).ToList(), DaysOfWeek = Enum.GetValues(typeof(DayOfWeek)).Cast<DayOfWeek>().ToList()
                });
                var schedule = await _host.Resolve<IScheduleService>().AddAsync(new Schedule
                {
                    Description = "Staff", ActiveFrom = new DateTime(2000, 1, 1), ActiveUntil = new DateTime(2100, 1, 1), TimeFrameIds = new List<int> { frame.Id }, AuthExpressionIds = new List<int>()
                });
                var zone = await Zone("Staff parking", z => z.ScheduleIds = new List<int> { schedule.Id });
                await Camera(zone.Id, 103);
                await _host.Resolve<IAuthorizationService>().AddAsync(new Authorization
                {
                    Plate = "2222CCC", Description = "", Comments = "", RequestedOn = DateTime.UtcNow, ActiveFrom = new DateTime(2000, 1, 1), ActiveUntil = new DateTime(2100, 1, 1), ZoneIds = new List<int> { zone.Id },
                    ZoneSchedules = new List<ZoneSchedulesTag> { new ZoneSchedulesTag { ZoneId = zone.Id, ScheduleIds = new List<int> { schedule.Id } } }
                });
                Actuator(103, ActuatorType.Authorized, adam);

                Read("2222CCC", 103, DateTime.Today.AddHours(19));
                Read("3333CCC", 103, DateTime.Today.AddHours(9));
                AssertSoon("6,6", "SELECT string_agg(\"Status\"::text, ',') FROM \"Plates\" WHERE \"PlateNumber\" IN ('2222CCC', '3333CCC')");
                Assert.False(adam.Coils[16]);

                Read("2222CCC", 103, DateTime.Today.AddHours(9));
                AssertSoon("0,6", PlateSql("2222CCC", "\"Status\"::text"));
                Assert.True(ProcessingHost.WaitFor(() => adam.Coils[16]));
            }
        }

        [Fact]
        public async Task Speed_over_a_section_is_worked_out_from_the_entrance_read_and_raises_the_alarm_of_the_zone()
        {
            var zone = await Zone("Motorway", z => { z.SpeedAlarm = true; z.SpeedLimit = 120; });
            var entrance = await Camera(zone.Id, 104);
            var exit = await Camera(zone.Id, 105);
            await _host.Resolve<ISectionService>().AddAsync(new Section { Name = "Tunnel", Distance = 1000, MaximumSeconds = 600, EntranceCameraId = entrance.Id, ExitCameraId = exit.Id });

            var now = DateTime.Now;
            Read("4444DDD", 104, now.AddSeconds(-30));
            Read("4444DDD", 104, now.AddSeconds(-20));
            AssertSoon(2L, "SELECT COUNT(*) FROM \"Plates\" WHERE \"PlateNumber\" = '4444DDD'");
            Read("4444DDD", 105, now);

            AssertSoon("0/0,0/0,1/180", PlateSql("4444DDD", "\"SpeedAlarm\"||'/'||round(\"Speed\")"));
        }

        [Fact]
        public async Task Prowling_is_raised_when_a_plate_is_read_the_times_set_within_the_minutes_set()
        {
            var zone = await Zone("Shop", z => { z.ProwlingAlarm = true; z.ProwlingMinutes = 10; z.ProwlingTimesDetected = 3; });
            await Camera(zone.Id, 106);
            await Camera(zone.Id, 107);

            Read("5555EEF", 106, DateTime.Now.AddMinutes(-30));
            Read("5555EEF", 106, DateTime.Now.AddMinutes(-20));
            Read("5555EEF", 107, DateTime.Now);
            Read("5555EEE", 106, DateTime.Now.AddMinutes(-5));
            Read("5555EEE", 106, DateTime.Now.AddMinutes(-3));
            Read("5555EEE", 107, DateTime.Now);

            AssertSoon("1", "SELECT \"ProwlingAlarm\"::text FROM \"Plates\" WHERE \"PlateNumber\" = '5555EEE' ORDER BY \"TakenOn\" DESC LIMIT 1");
            Assert.Equal("0,0,0", ProcessingHost.Sql(PlateSql("5555EEF", "\"ProwlingAlarm\"::text")));
        }

        [Fact]
        public async Task A_plate_against_the_expected_direction_raises_the_wrong_way_alarm()
        {
            var zone = await Zone("One way", z => z.KamikazeAlarm = true);
            await Camera(zone.Id, 108, expected: VehicleDirection.GettingCloser);

            Read("7777FFF", 108, DateTime.Now.AddSeconds(-1), Closer);
            Read("7777FFF", 108, DateTime.Now, Farther);

            AssertSoon("0,1", PlateSql("7777FFF", "\"KamikazeAlarm\"::text"));
        }

        [Fact]
        public async Task A_plate_staying_in_a_counting_area_longer_than_allowed_raises_the_time_in_zone_alarm()
        {
            var zone = await Zone("Loading bay");
            var entrance = await Camera(zone.Id, 109);
            var exit = await Camera(zone.Id, 110);
            var aforo = await _host.Resolve<IAforoService>().AddAsync(new Aforo
            {
                Name = "Bay", EntranceCameraIds = new List<int> { entrance.Id }, ExitCameraIds = new List<int> { exit.Id }, TimeInZoneAlarm = true, MaxMinutesInZone = 5
            });
            Func<string> inside = () => string.Join(",", _host.Resolve<TimeInZoneManager>().GetValues(aforo.Id).Select(v => v.Plate).OrderBy(p => p));

            Read("8888GGG", 109, DateTime.Now.AddMinutes(-10));
            Read("8888HHH", 109, DateTime.Now.AddMinutes(-10));
            Read("8888JJJ", 109, DateTime.Now);
            Assert.True(ProcessingHost.WaitFor(() => inside() == "8888GGG,8888HHH,8888JJJ"));
            Read("8888HHH", 110, DateTime.Now);
            Assert.True(ProcessingHost.WaitFor(() => inside() == "8888GGG,8888JJJ"));

            RunScheduledTasks();

            AssertSoon("8888GGG", "SELECT string_agg(\"PlateNumber\", ',') FROM \"Plates\" WHERE \"TimeInZoneAlarm\" = 1 AND \"PlateNumber\" LIKE '8888%'");
            Assert.Equal("8888JJJ", inside());
        }

        [Fact]
        public async Task Counting_follows_the_reads_in_and_out_is_reset_at_its_time_and_kept_in_its_history()
        {
            var zone = await Zone("Car park");
            var entrance = await Camera(zone.Id, 111, expected: VehicleDirection.GettingCloser);
            var exit = await Camera(zone.Id, 112);
            var aforos = _host.Resolve<IAforoService>();
            if (DateTime.Now.Second > 55) await Task.Delay(TimeSpan.FromSeconds(61 - DateTime.Now.Second));
            var aforo = await aforos.AddAsync(new Aforo { Name = "Park", EntranceCameraIds = new List<int> { entrance.Id }, ExitCameraIds = new List<int> { exit.Id }, ResetTime = DateTime.UtcNow });

            foreach (var (number, reader, direction) in new[] { ("9999A", 111, Closer), ("9999B", 111, Closer), ("9999C", 111, Closer), ("9999A", 112, 0), ("9999D", 111, Farther) })
                Read(number, reader, DateTime.Now, direction);
            Assert.Equal(1, aforos.Get(aforo.Id).Count);

            RunScheduledTasks();

            AssertSoon("1,2,3,2,1,0", "SELECT string_agg(\"Count\"::text, ',' ORDER BY \"Id\") FROM \"AforoHistory\" WHERE \"AforoId\" = " + aforo.Id);
            Assert.Equal(0, aforos.Get(aforo.Id).Count);
        }

        [Fact]
        public async Task Scheduled_clean_ups_delete_what_is_past_its_limit_seal_the_images_and_vacuum_the_database()
        {
            Config(("ImagePath", _host.ImageFolder), ("SavePlateImages", true), ("ImageDaysLimit", 2), ("PlateDaysLimit", 3), ("AuditDaysLimit", 7), ("AforoDaysLimit", 30));
            var zone = await Zone("Archive");
            await Camera(zone.Id, 113);
            await Camera(zone.Id, 113, CameraType.Environment);
            Read("OLD4DAYS", 113, DateTime.Now.AddDays(-4), images: true);
            Read("OLD1DAY", 113, DateTime.Now.AddDays(-1), images: true);
            AssertSoon(4L, "SELECT COUNT(*) FROM \"Images\" i JOIN \"Plates\" p ON p.\"Id\" = i.\"PlateId\" WHERE p.\"PlateNumber\" LIKE 'OLD%'");
            var oldFiles = ProcessingHost.Sql("SELECT string_agg(i.\"Path\", ',') FROM \"Images\" i JOIN \"Plates\" p ON p.\"Id\" = i.\"PlateId\" WHERE p.\"PlateNumber\" = 'OLD4DAYS'").ToString().Split(',');
            _host.Resolve<IAuditService>().AddSystemEvent("old", "Old");
            _host.Resolve<IAuditService>().AddSystemEvent("new", "New");
            ProcessingHost.Sql("UPDATE \"Audit\" SET \"Timestamp\" = now() - interval '8 days' WHERE \"Action\" = 'Old'");
            var aforo = await _host.Resolve<IAforoService>().AddAsync(new Aforo { Name = "Archive", EntranceCameraIds = new List<int>(), ExitCameraIds = new List<int>(), ResetTime = DateTime.UtcNow.AddHours(-3) });
            _host.Resolve<IAforoService>().AddOne(aforo.Id);
            _host.Resolve<IAforoService>().AddOne(aforo.Id);
            ProcessingHost.Sql("UPDATE \"AforoHistory\" SET \"Time\" = now() - interval '40 days' WHERE \"AforoId\" = " + aforo.Id + " AND \"Count\" = 1");

            RunScheduledTasks();

            AssertSoon("OLD1DAY", "SELECT string_agg(\"PlateNumber\", ',') FROM \"Plates\" WHERE \"PlateNumber\" LIKE 'OLD%'");
            AssertSoon(0L, "SELECT COUNT(*) FROM \"Images\" WHERE \"Timestamp\" < now() - interval '2 days'");
            Assert.All(oldFiles, f => Assert.False(File.Exists(f)));
            AssertSoon("New", "SELECT string_agg(\"Action\", ',') FROM \"Audit\" WHERE \"Action\" IN ('Old', 'New')");
            AssertSoon("2", "SELECT string_agg(\"Count\"::text, ',') FROM \"AforoHistory\" WHERE \"AforoId\" = " + aforo.Id);
            AssertSoon(0L, "SELECT COUNT(*) FROM \"Images\" WHERE \"SHA\" IS NULL OR length(\"SHA\") <> 64");
            AssertSoon(true, "SELECT bool_and(last_vacuum IS NOT NULL) FROM pg_stat_user_tables WHERE relname IN ('Plates', 'Images')");
        }
    }
}
