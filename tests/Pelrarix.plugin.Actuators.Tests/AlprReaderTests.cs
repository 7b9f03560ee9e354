using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.plugin.AlprReader;
using SyriRen;
using Xunit;

namespace Pelrarix.plugin.Actuators.Tests
{
    [Collection("host")]
    public class AlprReaderTests
    {
        private readonly HostFixture _host;

        public AlprReaderTests(HostFixture host)
        {
            _host = host;
        }

        /// <summary>An engine's plate frame; on the whitelist, with the hotlist item the engine adds to its reserved data.</summary>
        private static byte[] Frame(int alprId, string number, bool whitelisted)
        {
            var frame = MsgBase.Encode(new MsgPlate(alprId, HostFixture.Plate(number))).ToList();
            if (whitelisted)
                frame.InsertRange(frame.Count - 4, new[] { 0x50000002, 1, 2 }.SelectMany(BitConverter.GetBytes).Concat(Encoding.ASCII.GetBytes("ok")));
            return frame.ToArray();
        }

        /// <summary>Sends one frame as an engine does and waits until the reader has handled it and closed the connection.</summary>
        private bool Send(byte[] frame)
        {
            for (var deadline = DateTime.Now.AddSeconds(20); DateTime.Now < deadline; Thread.Sleep(100))
            {
                using (var client = new TcpClient())
                {
                    try
                    {
                        client.Connect("127.0.0.1", _host.AlprReaderPort);
                    }
                    catch (SocketException)
                    {
                        continue;
                    }
                    client.ReceiveTimeout = 10000;
                    client.GetStream().Write(frame, 0, frame.Length);
                    client.Client.Shutdown(SocketShutdown.Send);
                    return client.GetStream().Read(new byte[1], 0, 1) == 0;
                }
            }
            return false;
        }

        private static bool Refused(int port)
        {
            try
            {
                using (new TcpClient("127.0.0.1", port)) return false;
            }
            catch (SocketException)
            {
                return true;
            }
        }

        [Fact]
        public void Plate_sent_to_the_reader_port_is_published_as_read()
        {
            Assert.True(Send(Frame(31, "1234ABC", false)));

            var read = Assert.Single(PlateRecorder.Events, e => e.PlateReaderId == 31);
            Assert.IsType<PlateReadedEvent>(read);
            Assert.Equal("1234ABC", read.Plate.PlateNumber);
        }

        [Fact]
        public void Whitelisted_plate_sent_to_the_reader_opens_the_barrier_linked_to_it()
        {
            using (var adam = new ModbusServer())
            {
                var actuators = _host.Resolve<IActuatorService>();
                var actuator = actuators.AddAsync(new Actuator { Type = "Adam6060Controller", IP = "127.0.0.1", Port = adam.Port, User = "", Password = "", Channel = 1, State = 1 }).Result;
                _host.Resolve<IActuatorPlateReaderService>().AddAsync(new ActuatorPlateReader { PlateReaderId = 32, EventType = ActuatorType.Authorized, ActuatorIds = new List<int> { actuator.Id } }).Wait();

                Assert.True(Send(Frame(32, "5678XYZ", true)));

                var events = PlateRecorder.Events.Where(e => e.PlateReaderId == 32).Select(e => e.GetType()).ToList();
                Assert.Equal(2, events.Count);
                Assert.Contains(typeof(PlateReadedEvent), events);
                Assert.Contains(typeof(PlateAuthorizedEvent), events);
                Assert.True(adam.Coils[17]);
            }
        }

        [Fact]
        public void Listener_stops_and_starts_again()
        {
            var listener = _host.Resolve<IAlprReaderListener>();
            Assert.True(Send(Frame(33, "1111AAA", false)));

            listener.Stop();
            Assert.True(Refused(_host.AlprReaderPort));

            listener.Start();
            Assert.True(Send(Frame(34, "2222BBB", false)));
            Assert.Contains(PlateRecorder.Events, e => e.PlateReaderId == 34);
        }
    }
}
