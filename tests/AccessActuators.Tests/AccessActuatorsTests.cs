using System.Linq;
using System.Net;
using Access_Actuators;
using Pelrarix.Framework.Tests;
using Xunit;

namespace AccessActuators.Tests
{
    public class AdamTests
    {
        public static TheoryData<IAccessActuators> Adams => new TheoryData<IAccessActuators>
        {
            new ClsAdam6050(), new ClsAdam6052(), new ClsAdam6060(), new ClsAdam6266()
        };

        // As 010's Adam60xxController: Initialize(IP, Port) then ForceSingleCoil(Channel, State > 0).
        [Theory, MemberData(nameof(Adams))]
        public void ForceSingleCoilWritesTheDigitalOutputCoil(IAccessActuators adam)
        {
            using (var server = new ModbusServer())
            {
                dynamic device = adam;
                Assert.True(device.Initialize("127.0.0.1", server.Port));
                Assert.True(device.ForceSingleCoil(2, true));
                Assert.Equal(new[] { (5, 18, 0xFF00) }, server.Requests);
                Assert.True(server.Coils[18]);
                Assert.True(device.ForceSingleCoil(2, false));
                Assert.False(server.Coils[18]);
                device.Shutdown();
            }
        }

        [Fact]
        public void ReadCoilStatusReadsInputsFromCoilOneAndOutputsFromCoilSeventeen()
        {
            using (var server = new ModbusServer())
            {
                var adam = new ClsAdam6050();
                server.Coils[3] = true;
                Assert.True(adam.Initialize("127.0.0.1", server.Port));
                Assert.True(adam.ForceSingleCoil(1, true));
                Assert.True(adam.ReadCoilStatus(12 + 1, out bool output));
                Assert.True(adam.ReadCoilStatus(3, out bool input));
                Assert.True(adam.ReadCoilStatus(4, out bool other));
                // 013 hands the coil back negated.
                Assert.Equal(new[] { false, false, true }, new[] { output, input, other });
                Assert.Contains((1, 0, 12), server.Requests);
                Assert.Contains((1, 16, 6), server.Requests);
                adam.Shutdown();
            }
        }

        [Fact]
        public void RefusedWriteIsRetriedOnNewConnectionsThenFails()
        {
            using (var server = new ModbusServer { Refuse = true })
            {
                var adam = new ClsAdam6060();
                Assert.True(adam.Initialize("127.0.0.1", server.Port));
                Assert.False(adam.ForceSingleCoil(0, true));
                Assert.Equal(3, server.Requests.Count(r => r.Function == 5 && r.Address == 16));
                Assert.Equal(4, server.Connections);
                adam.Shutdown();
            }
        }
    }

    public class HttpDeviceTests
    {
        [Fact]
        public void HikvisionSetsThePulseThenRaisesAndLowersOutputOne()
        {
            using (var device = new HttpSink(AuthenticationSchemes.Basic))
            {
                var hikvision = new ClsHikvisionDO();
                Assert.True(hikvision.Initialize("127.0.0.1", device.Port, "admin", "secret", 20) && hikvision.Trigger());
                Assert.Equal(new[] { "/ISAPI/System/IO/outputs/1", "/ISAPI/System/IO/outputs/1/trigger", "/ISAPI/System/IO/outputs/1/trigger" },
                             device.Requests.Select(r => r.Path));
                Assert.All(device.Requests, r => Assert.Equal(("PUT", "admin", "secret"), (r.Method, r.User, r.Password)));
                Assert.Contains("<outputState>pulse</outputState><pulseDuration>20</pulseDuration>", device.Requests[0].Body);
                Assert.Contains("<outputState>high</outputState>", device.Requests[1].Body);
                Assert.Contains("<outputState>low</outputState>", device.Requests[2].Body);
            }
        }

        [Fact]
        public void AvigilonResetsConfiguresAndTriggersOutputZero()
        {
            using (var device = new HttpSink(AuthenticationSchemes.Basic))
            {
                var avigilon = new ClsAvigilonDO();
                Assert.True(avigilon.Initialize("127.0.0.1", device.Port, "admin", "secret", 0, 300) && avigilon.Trigger());
                Assert.Equal(new[] { "/cgi-x/digitalio", "/cgi-x/digitalio", "/cgi-x/trigger-digital-output" }, device.Requests.Select(r => r.Path));
                Assert.All(device.Requests, r => Assert.Equal(("POST", "admin", "secret"), (r.Method, r.User, r.Password)));
                Assert.Contains("\"idleState\":\"1\",\"duration\":\"555\"", device.Requests[0].Body);
                Assert.Contains("\"idleState\":\"0\",\"duration\":\"300\"", device.Requests[1].Body);
                Assert.Equal("output=0", device.Requests[2].Body);
            }
        }

        [Fact]
        public void DevicesFailWithoutCredentialsOrOnAnErrorAnswer()
        {
            using (var device = new HttpSink(AuthenticationSchemes.Basic) { Answer = path => (500, "") })
            {
                var avigilon = new ClsAvigilonDO();
                Assert.False(avigilon.Initialize("127.0.0.1", device.Port, "admin", "", 0, 300));
                Assert.False(avigilon.Trigger());
                Assert.Empty(device.Requests);

                var hikvision = new ClsHikvisionDO();
                Assert.False(hikvision.Initialize("127.0.0.1", device.Port, "admin", "secret", 20));
                Assert.Contains("500", hikvision.LastErrorMessage);
            }
        }
    }
}
