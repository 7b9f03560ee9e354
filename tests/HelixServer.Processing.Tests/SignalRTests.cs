using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR.Client;
using Microsoft.AspNet.SignalR.Client.Transports;
using Newtonsoft.Json.Linq;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Pelrarix.plugin.HelixServer.SignalR;
using Xunit;

namespace HelixServer.Processing.Tests
{
    [Collection("Processing")]
    public class SignalRTests
    {
        private readonly ProcessingHost _host;

        public SignalRTests(ProcessingHost host)
        {
            _host = host;
        }

        /// <summary>A SignalR client of the plug-in's connection, long polling, keeping the plates pushed to it ("number action").</summary>
        private sealed class Client : IDisposable
        {
            private readonly Connection _connection;
            public readonly ConcurrentQueue<string> Plates = new ConcurrentQueue<string>();

            public Client(string url)
            {
                _connection = new Connection(url + "/signalr");
                _connection.Received += data =>
                {
                    var message = JObject.Parse(data);
                    if ((string)message["name"] == "plate") Plates.Enqueue(message["body"]["resource"]["plateNumber"] + " " + message["body"]["action"]);
                };
                _connection.Start(new LongPollingTransport()).Wait();
            }

            public Task Login(string apiKey) => _connection.Send(new SignalRLoginInfo { Name = "login", Body = new LoginInfo { ApiKey = apiKey } });

            public bool Got(string plate) => ProcessingHost.WaitFor(() => Plates.Contains(plate));

            public void Dispose() => _connection.Dispose();
        }

        [Fact]
        public async Task A_plate_read_is_pushed_to_the_clients_logged_in_with_the_API_key_of_a_user_who_sees_its_zone()
        {
            var users = _host.Resolve<IUserService>();
            var guard = await users.AddAsync(new User { Username = "gatekeeper", Password = "x", Claims = new List<string> { "Basic" }, Language = "en" });
            var stranger = await users.AddAsync(new User { Username = "stranger", Password = "x", Claims = new List<string> { "Basic" }, Language = "en" });
            var zone = await _host.Resolve<IZoneService>().AddAsync(new Zone { Name = "Gate", Active = true, ScheduleIds = new List<int>(), UserIds = new List<int> { guard.Id } });
            await _host.Resolve<ICameraService>().AddAsync(new Camera { Name = "Gate", ZoneId = zone.Id, PlateReaderId = 114, Type = CameraType.Reader, Active = true, ReportType = ReportType.Both });
            Action<string> read = number => _host.Publish(new PlateReadedEvent(ProcessingHost.Plate(number, DateTime.Now), 114));

            using (var admin = new Client(_host.BaseUrl))
            using (var guarding = new Client(_host.BaseUrl))
            using (var strange = new Client(_host.BaseUrl))
            using (var anonymous = new Client(_host.BaseUrl))
            {
                await admin.Login((await users.GetAsync(1)).ApiKey);
                await guarding.Login(guard.ApiKey);
                await strange.Login(stranger.ApiKey);
                await anonymous.Login("not a key");

                read("SIGNAL1");
                Assert.True(admin.Got("SIGNAL1 Created") && guarding.Got("SIGNAL1 Created"));

                await _host.Resolve<BroadcastSignalRMessage>().HandleAsync(new UsersRightsModifiedEvent(new List<int> { guard.Id }));
                read("SIGNAL2");
                Assert.True(admin.Got("SIGNAL2 Created"));
                await guarding.Login(guard.ApiKey);
                read("SIGNAL3");
                Assert.True(guarding.Got("SIGNAL3 Created") && admin.Got("SIGNAL3 Created"));

                Assert.Equal(new[] { "SIGNAL1", "SIGNAL3" }, guarding.Plates.Where(p => p.EndsWith("Created")).Select(p => p.Split(' ')[0]));
                Assert.Empty(strange.Plates.Concat(anonymous.Plates));
            }
        }
    }
}
