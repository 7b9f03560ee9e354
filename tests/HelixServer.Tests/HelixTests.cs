using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core;
using Pelrarix.Core.Datastore;
using Pelrarix.Framework.Tests;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Managers;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Xunit;

namespace HelixServer.Tests
{
    [Collection("Helix")]
    public class HelixTests
    {
        private readonly HelixHost _host;

        public HelixTests(HelixHost host)
        {
            _host = host;
        }

        private Task<Zone> AddZone(string name, int parentId = 0, bool inherit = false, params int[] scheduleIds)
        {
            return _host.Resolve<IZoneService>().AddAsync(new Zone
            {
                Name = name, ParentZoneId = parentId, InheritSchedules = inherit, ScheduleIds = scheduleIds.ToList(), UserIds = new List<int>()
            });
        }

        [Fact]
        public void Start_creates_and_migrates_the_Helix6_database_then_seeds_it()
        {
            Assert.Equal("helix6", TestDb.Scalar("postgres", "SELECT pg_get_userbyid(datdba)::text FROM pg_database WHERE datname = '" + HelixHost.HelixDb + "'"));
            Assert.Equal(50L, TestDb.Scalar(HelixHost.HelixDb, "SELECT MAX(\"Version\") FROM \"VersionInfo\""));
            Assert.Equal("admin/false/[\"Admin\"]", TestDb.Scalar(HelixHost.HelixDb, "SELECT \"Username\"||'/'||(\"Password\" = '" + Security.SHA256Hash("admin") + "')::text||'/'||\"Claims\" FROM \"Users\" WHERE \"Id\" = 1"));
            Assert.Equal("Always,First seven days of each month,Office", TestDb.Scalar(HelixHost.HelixDb, "SELECT string_agg(\"Description\", ',' ORDER BY \"Description\") FROM \"TimeFrames\" WHERE \"Id\" <= 3"));
            Assert.Equal(2L, TestDb.Scalar(HelixHost.HelixDb, "SELECT COUNT(*) FROM \"AuthExpressions\" WHERE \"Description\" LIKE 'Plate number is %'"));
            Assert.Equal("Environment 1/1,Reader 1/0,Reader 2/0", TestDb.Scalar(HelixHost.HelixDb, "SELECT string_agg(c.\"Name\"||'/'||c.\"Type\", ',' ORDER BY c.\"Name\") FROM \"Cameras\" c JOIN \"Zones\" z ON z.\"Id\" = c.\"ZoneId\" WHERE z.\"Name\" = 'Default zone'"));
        }

        [Fact]
        public async Task Zones_keep_at_most_five_parents_and_are_deleted_only_without_subzones_or_active_cameras()
        {
            var zones = _host.Resolve<IZoneService>();
            var chain = new List<Zone> { await AddZone("Root") };
            for (var i = 1; i <= 5; i++) chain.Add(await AddZone("Level " + i, chain.Last().Id));
            await Assert.ThrowsAsync<ModelCreateNotAllowedException>(() => AddZone("Level 6", chain.Last().Id));
            Assert.Equal(chain.Skip(1).Select(z => z.Id).OrderBy(i => i), zones.GetAllChildZones(chain[0].Id).Select(z => z.Id).OrderBy(i => i));
            var loop = new Zone { Id = chain[1].Id, Name = "Level 1", ParentZoneId = chain[3].Id, ScheduleIds = new List<int>(), UserIds = new List<int>() };
            await Assert.ThrowsAsync<ModelUpdateNotAllowedException>(() => zones.UpdateAsync(loop));

            await Assert.ThrowsAsync<ModelDeleteNotAllowedException>(() => zones.DeleteAsync(chain[4].Id));
            var cameras = _host.Resolve<ICameraService>();
            var camera = await cameras.AddAsync(new Camera { Name = "Gate", ZoneId = chain[5].Id, Type = CameraType.Reader });
            Assert.Equal("Level 5", cameras.Get(camera.Id).Zone.Value.Name);
            await Assert.ThrowsAsync<ModelDeleteNotAllowedException>(() => zones.DeleteAsync(chain[5].Id));
            await cameras.DeleteAsync(camera.Id);
            await zones.DeleteAsync(chain[5].Id);
            Assert.False(zones.Exists(chain[5].Id));
            Assert.Equal(0, TestDb.Scalar(HelixHost.HelixDb, "SELECT \"Active\" FROM \"Zones\" WHERE \"Id\" = " + chain[5].Id));
        }

        [Fact]
        public async Task List_items_are_found_by_wildcards_whether_lists_are_encrypted_or_not()
        {
            var list = await _host.Resolve<IPlateListService>().AddAsync(new PlateList
            {
                Name = "Stolen", Type = ListType.Blacklist, Color = System.Drawing.Color.Red, UserIds = new List<int>(), OwnerId = 1
            });
            Assert.Equal(System.Drawing.Color.Red.ToArgb(), _host.Resolve<IPlateListService>().Get(list.Id).Color.ToArgb());
            var items = _host.Resolve<IListItemService>();
            Func<string, ListItem> item = plate => new ListItem { ListId = list.Id, Plate = plate, Description = "", ActiveFrom = DateTime.UtcNow, ActiveUntil = DateTime.UtcNow.AddYears(1) };
            await items.AddAsync(item("1234 abc"));
            await items.AddAsync(item("5678ABC"));
            await items.AddAsync(item("1234XYZ"));
            Func<string, Task<string>> search = async pattern => string.Join(",", (await items.PagedAsync(new PagingSpec<ListItem>
            {
                Page = 1, PageSize = 10, SortKey = "Plate", FilterExpression = x => x.ListId == list.Id && x.Plate.StrictContains(pattern)
            })).Records.Select(r => r.Plate));
            var stored = "SELECT string_agg(\"Plate\", ',' ORDER BY \"Plate\") FROM \"ListItems\" WHERE \"ListId\" = " + list.Id;
            var config = _host.Resolve<IHelixConfigService>();

            Assert.Equal("1234ABC,1234XYZ", await search("1234%"));
            Assert.Equal("5678ABC", await search("_678%"));

            config.SaveConfigDictionary(new Dictionary<string, object> { { "EncryptLists", true } });
            Assert.DoesNotContain("ABC", (string)TestDb.Scalar(HelixHost.HelixDb, stored));
            await items.AddAsync(item("1234DEF"));
            Assert.Equal("1234ABC,1234DEF,1234XYZ", await search("1234%"));
            config.SaveConfigDictionary(new Dictionary<string, object> { { "EncryptPassword", "changed password" } });
            Assert.Equal("1234ABC,1234DEF,1234XYZ", await search("1234%"));

            config.SaveConfigDictionary(new Dictionary<string, object> { { "EncryptLists", false } });
            Assert.Equal("1234ABC,1234DEF,1234XYZ,5678ABC", TestDb.Scalar(HelixHost.HelixDb, stored));
            Assert.Equal("1234DEF", await search("%DEF"));
        }

        [Fact]
        public async Task Schedules_and_time_frames_decide_the_authorization_of_a_plate_in_a_zone_that_inherits_them()
        {
            var odd = (await _host.Resolve<IAuthExpressionService>().AllAsync()).Single(e => e.Description == "Plate number is odd");
            var frame = await _host.Resolve<ITimeFrameService>().AddAsync(new TimeFrame
            {
                Description = "Morning shift", IgnoreYear = true, StartDay = 1, StopDay = 31, StartHour = 7, StartMinute = 30, StopHour = 18, StopMinute = 15,
                Months = Enumerable.Range(1, 12).ToList(), DaysOfWeek = Enum.GetValues(typeof(DayOfWeek)).Cast<DayOfWeek>().ToList()
            });
            var schedule = await _host.Resolve<IScheduleService>().AddAsync(new Schedule
            {
                Description = "Staff", ActiveFrom = new DateTime(2000, 1, 1), ActiveUntil = new DateTime(2100, 1, 1),
                TimeFrameIds = new List<int> { frame.Id }, AuthExpressionIds = new List<int> { odd.Id }
            });
            var site = await AddZone("Site", 0, false, schedule.Id);
            var parking = await AddZone("Parking", site.Id, true);
            await _host.Resolve<IAuthorizationService>().AddAsync(new Authorization
            {
                Plate = "STAFFA", Description = "Staff car", Comments = "", RequestedOn = DateTime.UtcNow, ActiveFrom = new DateTime(2000, 1, 1), ActiveUntil = new DateTime(2100, 1, 1), ZoneIds = new List<int> { site.Id },
                ZoneSchedules = new List<ZoneSchedulesTag> { new ZoneSchedulesTag { ZoneId = site.Id, ScheduleIds = new List<int> { schedule.Id } } }
            });
            var manager = _host.Resolve<IScheduleManager>();
            Func<string, int, int, Task<VehicleStatus>> check = (number, hour, minute) => manager.CheckStatusAsync(new Plate
            {
                PlateNumber = number, ZoneId = parking.Id, TakenOn = new DateTime(2024, 3, 4, hour, minute, 0, DateTimeKind.Local)
            });

            Assert.Equal(VehicleStatus.OK, await check("STAFFA", 8, 10));
            Assert.Equal(VehicleStatus.NoAuth, await check("STAFFA", 18, 30));
            Assert.Equal(VehicleStatus.OK, await check("VISIT13", 8, 10));
            Assert.Equal(VehicleStatus.NoAuth, await check("VISITA", 8, 10));
        }

        [Fact]
        public async Task Users_keep_what_they_are_created_with_and_are_locked_out_after_the_maximum_failed_logins()
        {
            var users = _host.Resolve<IUserService>();
            var user = await users.AddAsync(new User
            {
                Username = "Operator", Password = "secret", Claims = new List<string> { "Basic" }, Language = "es", UserId = "OP-7",
                PushbulletApikey = "push-key", PushbulletSelectedDevices = new List<PushbulletDevice> { new PushbulletDevice { iden = "d1", nickname = "Phone" } }
            });
            user = await users.GetAsync(user.Id);
            Assert.Equal("operator/OP-7/push-key/d1", user.Username + "/" + user.UserId + "/" + user.PushbulletApikey + "/" + user.PushbulletSelectedDevices.Single().iden);

            // Salted: the same password is stored under another hash, and a stored unsalted SHA-256 still logs in.
            var other = await users.AddAsync(new User { Username = "Other", Password = "secret", Claims = new List<string>(), Language = "en" });
            Assert.NotEqual(user.Password, (await users.GetAsync(other.Id)).Password);
            TestDb.Scalar(HelixHost.HelixDb, "UPDATE \"Users\" SET \"Password\" = '" + Security.SHA256Hash("secret") + "' WHERE \"Id\" = " + other.Id);
            Assert.NotNull(await users.LoginUserAsync("other", "secret"));

            Assert.Null(await users.LoginUserAsync("operator", "wrong"));
            var logged = await users.LoginUserAsync("OPERATOR", "secret");
            Assert.Equal(user.Id, (await users.FindUserAsync(logged.Cookie)).Id);
            Assert.Null(await users.LoginUserAsync("operator", "wrong"));
            Assert.Null(await users.LoginUserAsync("operator", "wrong"));
            Assert.NotNull(await users.LoginUserAsync("operator", "secret"));

            for (var i = 0; i < 3; i++) Assert.Null(await users.LoginUserAsync("operator", "wrong"));
            Assert.Null(await users.LoginUserAsync("operator", "secret"));
            Assert.True((await users.GetAsync(user.Id)).DisabledUntil > DateTime.UtcNow.AddMinutes(4));
        }
    }
}
