using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using Pelrarix.Framework.Tests;
using Xunit;

namespace HelixServer.Api.Tests
{
    [Collection("Api")]
    public class ActuatorTests
    {
        private readonly ApiHost _host;

        public ActuatorTests(ApiHost host)
        {
            _host = host;
        }

        [Fact]
        public async Task Actuator_test_triggers_its_device_through_the_controller_its_type_names()
        {
            using (var device = new HttpSink(AuthenticationSchemes.Basic))
            using (var admin = _host.Admin())
            {
                Assert.Contains("AxisController", (await admin.Get("api/actuator/validtypes")).Select(t => (string)t));
                var actuator = await admin.Send(HttpMethod.Post, "api/actuator",
                    new { description = "Barrier", type = "axiscontroller", ip = "127.0.0.1", port = device.Port, user = "u", password = "p", channel = 2, period = 500 }, HttpStatusCode.Created);

                await admin.Get("api/actuator/" + (int)actuator["id"] + "/test");
                Assert.Equal(("GET", "/axis-cgi/io/output.cgi?action=2:/500%5C", "u", "p"), device.Requests.Select(r => (r.Method, r.Path, r.User, r.Password)).Last());

                device.Answer = path => (500, "");
                await admin.Get("api/actuator/" + (int)actuator["id"] + "/test", HttpStatusCode.BadRequest);
            }
        }
    }
}
