using System;
using System.Diagnostics;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using Pelrarix.Framework.Tests;
using Xunit;

namespace HelixServer.Api.Tests
{
    [Collection("Api")]
    public class ConfigTests
    {
        private readonly ApiHost _host;

        public ConfigTests(ApiHost host)
        {
            _host = host;
        }

        [Fact]
        public async Task Server_settings_are_read_and_saved_as_one_resource_and_an_API_key_reset_only_when_asked()
        {
            using (var admin = _host.Admin())
            {
                var config = (JObject)await admin.Get("api/serverconfig");
                Assert.Equal(1, (int)config["id"]);
                var key = (string)config["serverApiKey"];

                config["maximumLoginTries"] = 11;
                await admin.Send(HttpMethod.Put, "api/serverconfig", config, HttpStatusCode.BadRequest);
                config["maximumLoginTries"] = 3;
                config["auditDaysLimit"] = 30;
                await admin.Send(HttpMethod.Put, "api/serverconfig/1", config, HttpStatusCode.Accepted);
                config = (JObject)await admin.Get("api/serverconfig/1");
                Assert.Equal(30, (int)config["auditDaysLimit"]);
                Assert.Equal(key, (string)config["serverApiKey"]);

                config["resetApiKey"] = true;
                await admin.Send(HttpMethod.Put, "api/serverconfig", config, HttpStatusCode.Accepted);
                var watch = Stopwatch.StartNew();
                while (key == (string)(await admin.Get("api/serverconfig"))["serverApiKey"] && watch.Elapsed < TimeSpan.FromSeconds(10))
                {
                    await Task.Delay(50);
                }
                Assert.NotEqual(key, (string)(await admin.Get("api/serverconfig"))["serverApiKey"]);

                await admin.Send(HttpMethod.Put, "api/platemanagerconfig", new { id = 1, imagePath = "/no/such/folder" }, HttpStatusCode.BadRequest);
            }
        }

        [Fact]
        public async Task SMTP_test_mail_goes_to_the_configured_server()
        {
            using (var sink = new SmtpSink())
            using (var admin = _host.Admin())
            {
                await admin.Send(HttpMethod.Put, "api/smtpconfig",
                    new { id = 1, smtpHost = "127.0.0.1", smtpPort = sink.Port, smtpUsername = "helix@example.com", smtpPassword = "pw", smtpTimeout = 10 }, HttpStatusCode.Accepted);
                Assert.Equal("", (string)(await admin.Get("api/smtpconfig"))["smtpPassword"]);
                await admin.Send(HttpMethod.Put, "api/smtptest", new { id = 1, smtpTestEmail = "not an address" }, HttpStatusCode.BadRequest);

                await admin.Send(HttpMethod.Put, "api/smtptest", new { id = 1, smtpTestEmail = "ops@example.com" }, HttpStatusCode.Accepted);

                Assert.True(sink.Message.Wait(TimeSpan.FromSeconds(10)));
                Assert.Contains("Subject: [Helix6] SMTP test", sink.Message.Result);
                Assert.Contains("ops@example.com", sink.Message.Result);
            }
        }
    }
}
