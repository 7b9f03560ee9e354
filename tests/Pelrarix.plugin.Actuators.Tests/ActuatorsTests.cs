using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.plugin.Actuators.Controllers;
using Xunit;

namespace Pelrarix.plugin.Actuators.Tests
{
    [Collection("host")]
    public class ActuatorsTests
    {
        private readonly HostFixture _host;
        private readonly IActuatorService _actuators;
        private readonly IActuatorPlateReaderService _links;

        public ActuatorsTests(HostFixture host)
        {
            _host = host;
            _actuators = host.Resolve<IActuatorService>();
            _links = host.Resolve<IActuatorPlateReaderService>();
        }

        private int Add(string type, int port, int channel = 0, string user = "", int state = 1, int period = 0)
        {
            return _actuators.AddAsync(new Actuator { Type = type, IP = "127.0.0.1", Port = port, User = user, Password = user == "" ? "" : "secret",
                                                      Channel = channel, State = state, Period = period }).Result.Id;
        }

        private void Link(int plateReaderId, ActuatorType eventType, params int[] actuatorIds)
        {
            _links.AddAsync(new ActuatorPlateReader { PlateReaderId = plateReaderId, EventType = eventType, ActuatorIds = actuatorIds.ToList() }).Wait();
        }

        [Fact]
        public async Task Actuators_and_their_links_are_added_read_updated_and_deleted()
        {
            var actuator = await _actuators.AddAsync(new Actuator { Description = "gate", Type = "AxisController", IP = "127.0.0.1", Port = 80, User = "", Password = "" });
            actuator.Description = "main gate";
            await _actuators.UpdateAsync(actuator);
            Assert.Equal("main gate", (await _actuators.GetAsync(actuator.Id)).Description);
            Assert.Contains(await _actuators.GetAllAsync(), a => a.Id == actuator.Id);

            var link = await _links.AddAsync(new ActuatorPlateReader { PlateReaderId = 20, EventType = ActuatorType.Authorized, ActuatorIds = new List<int> { actuator.Id, 99 } });
            link.EventType = ActuatorType.Blacklist;
            await _links.Update(link);
            Assert.Equal(new[] { actuator.Id, 99 }, (await _links.GetByIdAsync(link.Id)).ActuatorIds);
            Assert.Equal(ActuatorType.Blacklist, Assert.Single(_links.GetByPlateReaderId(20)).EventType);
            Assert.Contains(await _links.GetAll(), l => l.Id == link.Id);
            Assert.True(_links.Any());

            await _links.Delete(link.Id);
            await _actuators.DeleteAsync(actuator.Id);
            Assert.Empty(_links.GetByPlateReaderId(20));
            Assert.False(_actuators.Exists(actuator.Id));
        }

        [Fact]
        public void Authorized_plate_sets_the_output_coil_of_each_adam_module_linked()
        {
            using (var adam = new ModbusServer())
            {
                Link(21, ActuatorType.Authorized, Add("Adam6050Controller", adam.Port, 0), Add("Adam6052Controller", adam.Port, 1),
                     Add("adam6060controller", adam.Port, 2), Add("Adam6266Controller", adam.Port, 3));

                _host.Resolve<IEventAggregator>().PublishEvent(new PlateAuthorizedEvent(HostFixture.Plate("1234ABC"), 21));

                Assert.Equal(new[] { 16, 17, 18, 19 }, adam.Requests.Where(r => r.Function == 5 && r.Value == 0xFF00).Select(r => r.Address));
            }
        }

        [Fact]
        public void Only_actuators_linked_to_the_reader_and_the_event_type_are_triggered()
        {
            using (var adam = new ModbusServer())
            {
                Link(22, ActuatorType.Authorized, Add("Adam6050Controller", adam.Port, 0));
                Link(22, ActuatorType.Blacklist, Add("Adam6050Controller", adam.Port, 1));
                Link(23, ActuatorType.Blacklist, Add("Adam6050Controller", adam.Port, 2));

                _host.Resolve<IEventAggregator>().PublishEvent(new PlateBlacklistEvent(HostFixture.Plate("6666FFF"), 22));

                Assert.Equal(new[] { false, true, false }, adam.Coils.Skip(16).Take(3));
            }
        }

        [Fact]
        public void Http_devices_are_triggered_with_the_actuator_credentials()
        {
            using (var device = new HttpSink(AuthenticationSchemes.Basic))
            {
                Link(24, ActuatorType.Authorized, Add("AxisController", device.Port, 2, "admin", period: 500),
                     Add("HikvisionController", device.Port, user: "admin", period: 20), Add("AvigilonController", device.Port, user: "admin", state: 0, period: 300));

                _host.Resolve<IEventAggregator>().PublishEvent(new PlateAuthorizedEvent(HostFixture.Plate("7777GGG"), 24));

                Assert.Equal(new[]
                {
                    "GET /axis-cgi/io/output.cgi?action=2:/500%5C",
                    "PUT /ISAPI/System/IO/outputs/1", "PUT /ISAPI/System/IO/outputs/1/trigger", "PUT /ISAPI/System/IO/outputs/1/trigger",
                    "POST /cgi-x/digitalio", "POST /cgi-x/digitalio", "POST /cgi-x/trigger-digital-output"
                }, device.Requests.Select(r => r.Method + " " + r.Path));
                Assert.All(device.Requests, r => Assert.Equal(("admin", "secret"), (r.User, r.Password)));
                Assert.Contains("<outputState>high</outputState>", device.Requests[2].Body);
                Assert.Equal("output=0", device.Requests[6].Body);
            }
        }

        [Theory]
        [InlineData("01", true)]
        [InlineData("02", false)]
        [InlineData("99", false)]
        public void Skidata_barrier_answer_code_gives_the_result(string code, bool opened)
        {
            var barrier = new TcpListener(IPAddress.Loopback, 0);
            barrier.Start();
            try
            {
                var command = Task.Run(() =>
                {
                    using (var client = barrier.AcceptTcpClient())
                    {
                        var received = new byte[10];
                        for (int read = 0, n = 1; read < received.Length && n > 0; read += n)
                            n = client.GetStream().Read(received, read, received.Length - read);
                        var answer = Encoding.ASCII.GetBytes("\u00020007" + code + "\u0003");
                        client.GetStream().Write(answer, 0, answer.Length);
                        return Encoding.ASCII.GetString(received);
                    }
                });
                var actuator = new Actuator { IP = "127.0.0.1", Port = ((IPEndPoint)barrier.LocalEndpoint).Port, Channel = 7 };

                Assert.Equal(opened, new SkidataController(LogManager.GetLogger("test")).Trigger(actuator));
                Assert.Equal("\u000200007P01\u0003", command.Result);
            }
            finally
            {
                barrier.Stop();
            }
        }

        [Fact]
        public void Unknown_actuator_type_is_skipped_and_the_next_actuator_is_triggered()
        {
            using (var adam = new ModbusServer())
            {
                Link(25, ActuatorType.Authorized, Add("BarrierController", 502), Add("Adam6050Controller", adam.Port, 4));

                _host.Resolve<ActuatorsPlugin>().Handle(new PlateAuthorizedEvent(HostFixture.Plate("8888HHH"), 25));

                Assert.True(adam.Coils[20]);
            }
        }
    }
}
