using System.Linq;
using CPPCli;
using Pelrarix.Framework.Tests;
using Pelrarix.plugin.EvroNor;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Xunit;

namespace VxPlatesConfigurer.Tests
{
    [Collection("Configurer")]
    public class ConfigurerTests
    {
        private readonly ConfigurerHost _host;

        public ConfigurerTests(ConfigurerHost host)
        {
            _host = host;
        }

        private static object Helix(string sql)
        {
            return TestDb.Scalar(ConfigurerHost.HelixDb, sql);
        }

        [Fact]
        public void Login_RefusesTheTrialAnswer()
        {
            Assert.False(_host.Container.Resolve<ILoginModel>().Login());
        }

        [Fact]
        public void Devices_ListedFromTheCoreAndSavedAsEvroNorDevices()
        {
            var setup = (SetupModel)_host.Container.Resolve<ISetupModel>();
            Assert.Empty(setup.AvailableDevices);
            setup.ConfiguredDevices.Clear();
            setup.ConfiguredDevices.Add(new ReaderToDeviceModel { PlateReaderId = 1, FriendlyName = "Gate A" });
            using (var vx = new VXSystem("127.0.0.1", ""))
            {
                Assert.Equal(Results.Value.TrialMode, vx.Login("admin", "secret"));
                setup.InitializeDevices(vx.GetDataSourcesByType(DataSource.Types.Camera));
            }
            Assert.Equal(new[] { "Exit B" }, setup.AvailableDevices.Select(d => d.Name));

            setup.SendAuth = true;
            setup.Save();
            Assert.Equal("1/Gate A", TestDb.Scalar(ConfigurerHost.CoreDb, "SELECT string_agg(\"PlateReaderId\"||'/'||\"FriendlyName\", ',') FROM \"EvroNorDevices\""));
            Assert.Equal("127.0.0.1/admin/secret/1/0", TestDb.Scalar(ConfigurerHost.CoreDb,
                "SELECT string_agg(\"CoreIP\"||'/'||\"Username\"||'/'||\"Password\"||'/'||\"SendAuth\"||'/'||\"SendRead\", ',') FROM \"EvroNor\""));
        }

        [Fact]
        public void ImageFolderAndStoreFlag_SavedAtOnce()
        {
            var helix = _host.Container.Resolve<Helix6Configurer>();
            helix.ImageDirectory = "/srv/plates";
            helix.StoreImages = true;
            Assert.Equal("/srv/plates", Helix("SELECT \"Value\" FROM \"Config\" WHERE \"Key\" = 'imagepath'"));
            Assert.Equal("True", Helix("SELECT \"Value\" FROM \"Config\" WHERE \"Key\" = 'saveplateimages'"));
        }

        [Fact]
        public void AuthorizeAll_CreatesTheGlobalSchedule()
        {
            var helix = _host.Container.Resolve<Helix6Configurer>();
            Assert.True(helix.AuthorizeAll);
            helix.AuthorizeAll = false;
            Assert.Equal("0", Helix("SELECT string_agg(\"Global\"::text, ',') FROM \"Schedules\" WHERE \"Description\" = 'Dranetia global schedule'"));
            helix.AuthorizeAll = true;
        }

        [Fact]
        public void ApiKey_OfTheAdmin_CreatedWhenMissing()
        {
            var helix = _host.Container.Resolve<Helix6Configurer>();
            var key = helix.ApiKey;
            Assert.Equal(key, helix.ApiKey);
            Assert.Equal(key, Helix("SELECT string_agg(\"ApiKey\", ',') FROM \"Users\" WHERE \"Username\" = 'admin'"));
        }

        [Fact]
        public void Save_CreatesTheDefaultZoneListsAndCameras()
        {
            var helix = _host.Container.Resolve<Helix6Configurer>();
            _host.Container.Resolve<ISetupModel>().ConfiguredDevices.Add(new ReaderToDeviceModel { PlateReaderId = 7, FriendlyName = "Exit B" });
            // what the window's bindings read when it opens
            Assert.Empty(helix.AvailableZones);
            Assert.True(helix.AuthorizeAll);
            Assert.NotNull(helix.ApiKey);

            Assert.True(helix.Save());
            var zone = _host.Container.Resolve<IZoneService>().All().Single();
            Assert.Equal("Default", zone.Name);
            Assert.Equal(zone.Id, helix.SelectedZone.Id);
            var schedule = _host.Container.Resolve<IScheduleService>().AllAsync().Result.Single(s => s.Description == "Dranetia global schedule");
            Assert.Equal(new[] { schedule.Id }, zone.ScheduleIds);
            Assert.Equal("Blacklist,Whitelist", Helix("SELECT string_agg(\"Name\", ',' ORDER BY \"Name\") FROM \"PlateLists\" WHERE \"ZoneId\" = " + zone.Id));
            Assert.Equal("Exit B", Helix("SELECT string_agg(\"Name\", ',') FROM \"Cameras\" WHERE \"PlateReaderId\" = 7 AND \"ZoneId\" = " + zone.Id));
        }
    }
}
