using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.plugin.EvroNor;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Newtonsoft.Json.Linq;
using SyriRen;
using Xunit;
using PlateAuthorizedEvent = Pelrarix.Core.PlateReaders.Events.PlateAuthorizedEvent;

namespace Plugins.EvroNor.Tests
{
    [Collection("EvroNor")]
    public class EvroNorTests
    {
        private readonly EvroNorHost _host;

        public EvroNorTests(EvroNorHost host)
        {
            _host = host;
        }

        private static AlprPlate Plate(string number)
        {
            return new AlprPlate(DateTime.Now.Ticks / TimeSpan.TicksPerMillisecond) { PlateNumber = number, PlateCountry = "ES", PlatePosition = new[] { 20, 10, 120, 40 } };
        }

        /// <summary>A plate as 008 stores it, read by the reader camera of plate reader 1.</summary>
        private async Task<Plate> HelixPlate(string number)
        {
            var camera = _host.Container.Resolve<ICameraService>().All().Single(c => c.PlateReaderId == 1 && c.Type == CameraType.Reader);
            return await _host.Container.Resolve<IPlateService>().AddAsync(new Plate
            {
                CameraId = camera.Id, ZoneId = camera.ZoneId, PlateNumber = number, Country = "ES", TakenOn = DateTime.Now,
                VehicleMaker = "", VehicleModel = "", VehicleColor = "", EnvImageIds = new List<int>()
            });
        }

        [Fact]
        public void Start_logs_in_maps_the_devices_by_name_and_creates_the_four_situations()
        {
            Assert.Equal("1/ds-1/dev-1/gate a,2/ds-2/dev-2/Exit B,3///Nowhere", EvroNorHost.Sql(
                "SELECT string_agg(\"PlateReaderId\"||'/'||COALESCE(\"EvroNorId\",'')||'/'||COALESCE(\"DeviceId\",'')||'/'||\"FriendlyName\", ',' ORDER BY \"PlateReaderId\") FROM \"EvroNorDevices\""));
            lock (_host.Vms)
            {
                Assert.Equal(new[] { "external/pelco/lprAuthorized/7", "external/pelco/lprBlacklist/9", "external/pelco/lprDetected/7", "external/pelco/lprNotAuthorized/7" },
                    _host.Vms.Situations.Select(s => s.Type + "/" + s.Severity).OrderBy(s => s));
            }
        }

        [Fact]
        public async Task Each_plate_event_injects_an_event_with_the_plate_on_the_device_of_its_reader()
        {
            var aggregator = _host.Container.Resolve<IEventAggregator>();
            var read = Plate("E1READ");
            aggregator.PublishEvent(new PlateReadedEvent(read, 1));
            aggregator.PublishEvent(new PlateAuthorizedEvent(Plate("E1AUTH"), 2));
            aggregator.PublishEvent(new BlacklistEvent((await HelixPlate("E1BLACK")).Id, 0));
            aggregator.PublishEvent(new PlateNotAuthorizedEvent((await HelixPlate("E1NOAUTH")).Id, 0));

            var expected = new[] { "E1READ/lprDetected/dev-1", "E1AUTH/lprAuthorized/dev-2", "E1BLACK/lprBlacklist/dev-1", "E1NOAUTH/lprNotAuthorized/dev-1" };
            foreach (var line in expected)
            {
                var parts = line.Split('/');
                Assert.True(EvroNorHost.WaitFor(() => _host.Events(parts[0]).Any(e => e.SituationType == "external/pelco/" + parts[1])), line);
                var injected = _host.Events(parts[0]).First(e => e.SituationType == "external/pelco/" + parts[1]);
                Assert.Equal(parts[2], injected.SourceDeviceId);
                Assert.Equal(parts[2], injected.GeneratorDeviceId);
            }
            var readEvent = _host.Events("E1READ").Single(e => e.SituationType.EndsWith("lprDetected"));
            Assert.Equal(new DateTime(read.TimeStamp * TimeSpan.TicksPerMillisecond, DateTimeKind.Local).ToUniversalTime(), readEvent.Time);
            Assert.Superset(new HashSet<string> { "PlateCountry=ES", "Left=20", "Top=10", "Right=120", "Buttom=40" }, new HashSet<string>(readEvent.Properties.Select(p => p.Key + "=" + p.Value)));
        }

        [Fact]
        public async Task The_API_lists_the_devices_with_their_Helix_reader_camera()
        {
            var apiKey = (string)TestDb.Scalar(EvroNorHost.HelixDb, "SELECT \"ApiKey\" FROM \"Users\" WHERE \"Id\" = 1");
            using (var client = new HttpClient { BaseAddress = new Uri(_host.BaseUrl) })
            {
                client.DefaultRequestHeaders.Add("X-Api-Key", apiKey);
                var devices = JArray.Parse(await client.GetStringAsync("api/vxcamera"));
                var cameras = _host.Container.Resolve<ICameraService>().All().Where(c => c.Type == CameraType.Reader).ToDictionary(c => c.PlateReaderId, c => c.Id);
                Assert.Equal(new[] { "1/ds-1/gate a/" + cameras[1], "2/ds-2/Exit B/" + cameras[2], "3//Nowhere/" + cameras[3] },
                    devices.Select(d => d["plateReaderId"] + "/" + d["evroNorId"] + "/" + d["friendlyName"] + "/" + d["helix6Id"]).OrderBy(d => d));
            }
        }

        [Fact]
        public async Task A_flag_off_or_a_failed_login_injects_nothing()
        {
            var plugin = _host.Container.Resolve<EvroNorPlugin>();
            Func<string, Task> all = async number =>
            {
                plugin.Handle(new PlateReadedEvent(Plate(number), 1));
                plugin.Handle(new PlateAuthorizedEvent(Plate(number), 1));
                await plugin.HandleAsync(new BlacklistEvent((await HelixPlate(number)).Id, 0));
                await plugin.HandleAsync(new PlateNotAuthorizedEvent((await HelixPlate(number)).Id, 0));
            };
            try
            {
                EvroNorHost.Sql("UPDATE \"EvroNor\" SET \"SendRead\" = 0, \"SendAuth\" = 0, \"SendBlacklist\" = 0, \"SendNoAuth\" = 0");
                await all("E1OFF");
                Assert.Empty(_host.Events("E1OFF"));

                EvroNorHost.Sql("UPDATE \"EvroNor\" SET \"SendRead\" = 1, \"SendAuth\" = 1, \"SendBlacklist\" = 1, \"SendNoAuth\" = 1, \"Password\" = 'wrong'");
                plugin.Handle(new PluginStartEvent());
                await all("E1IDLE");
                Assert.Empty(_host.Events("E1IDLE"));
            }
            finally
            {
                EvroNorHost.Sql("UPDATE \"EvroNor\" SET \"SendRead\" = 1, \"SendAuth\" = 1, \"SendBlacklist\" = 1, \"SendNoAuth\" = 1, \"Password\" = 'secret'");
                plugin.Handle(new PluginStartEvent());
            }
        }
    }
}
