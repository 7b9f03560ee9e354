using System;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using BeldeNix;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.JSONNotification;
using Xunit;

namespace Plugins.Notification.Tests
{
    public class JSONNotificationTests : IDisposable
    {
        private const string Database = "pelrarix_notification_json";
        private readonly LoopbackEndpoint _endpoint = new LoopbackEndpoint();
        private readonly NotificationHost _host = new NotificationHost(Database);

        public void Dispose()
        {
            _host.Dispose();
            _endpoint.Dispose();
        }

        private Task Target(int plateReaderId, string username, string password)
        {
            return _host.Container.Resolve<IJSONService>().Insert(new JSONModel
            {
                PlateReaderId = plateReaderId,
                URL = "http://127.0.0.1:" + _endpoint.Port + "/events",
                CameraId = "cam-" + plateReaderId,
                Username = username,
                Password = password
            });
        }

        [Fact]
        public async Task Plate_read_is_posted_as_the_filled_json_template_with_basic_auth()
        {
            await Target(1, "user", "secret");
            var plate = NotificationHost.Plate("1234BCD");

            _host.Publish(new PlateReadedEvent(plate, 1));

            var request = await _endpoint.Receive();
            Assert.StartsWith("POST /events HTTP/1.1\r\n", request);
            Assert.Contains("\r\nAuthorization: Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes("user:secret")) + "\r\n", request);
            Assert.Contains("\r\nContent-Type: application/json\r\n", request);
            var json = JsonConvert.DeserializeObject<JObject>(request.Substring(request.IndexOf("\r\n\r\n", StringComparison.Ordinal)),
                new JsonSerializerSettings { DateParseHandling = DateParseHandling.None });
            Assert.DoesNotContain("$", json.ToString());
            Assert.Equal("1234BCD", (string)json["platenumber"]);
            Assert.Equal("cam-1", (string)json["cameraid"]);
            Assert.Equal("ES", (string)json["country"]);
            Assert.Equal(new DateTime(plate.TimeStamp * TimeSpan.TicksPerMillisecond).ToString("yyyy-MM-ddTHH:mm:sszzz"), (string)json["timestamp"]);
            Assert.Equal(new[] { "10", "20", "40", "120", "200", "100" }, new[] { "top", "left", "bottom", "right", "width", "height" }.Select(k => (string)json[k]));
            Assert.Equal("", (string)json["latitude"]);
            var image = Convert.FromBase64String((string)json["image"]);
            Assert.Equal(plate.ImageOcr.GetImageBytesAs(VxImage.ImageType.VX_JPEG), image);
            Assert.Equal(image.Length.ToString(), (string)json["sizeinbytes"]);
        }

        [Fact]
        public async Task Reader_without_target_posts_nothing_and_basic_auth_needs_both_credentials()
        {
            await Target(2, "user", null);
            var plugin = _host.Container.Resolve<JSONPlugin>();

            await plugin.HandleAsync(new PlateReadedEvent(NotificationHost.Plate("NOTARGET"), 3));
            Assert.False(_endpoint.Pending);

            _host.Publish(new PlateReadedEvent(NotificationHost.Plate("NOAUTH"), 2));
            var request = await _endpoint.Receive();
            Assert.Contains("NOAUTH", request);
            Assert.DoesNotContain("Authorization:", request);
        }
    }
}
