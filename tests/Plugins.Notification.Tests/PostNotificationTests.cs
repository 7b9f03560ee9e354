using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Linq;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.PostNotification;
using Xunit;

namespace Plugins.Notification.Tests
{
    public class PostNotificationTests : IDisposable
    {
        private const string Database = "pelrarix_notification_post";
        private readonly LoopbackEndpoint _endpoint = new LoopbackEndpoint();
        private NotificationHost _host;

        public void Dispose()
        {
            _host?.Dispose();
            _endpoint.Dispose();
        }

        private void Target(int plateReaderId)
        {
            _host.Container.Resolve<IPostNotificationService>().Insert(new PostNotificationModel
            {
                PlateReaderId = plateReaderId,
                Host = "127.0.0.1",
                Port = _endpoint.Port,
                Path = "/notify",
                CameraId = "cam-" + plateReaderId
            });
        }

        private async Task<XElement> Received()
        {
            var request = await _endpoint.Receive();
            Assert.StartsWith("POST /notify HTTP/1.1\r\nContent-Type: text/xml\r\n", request);
            var xml = XElement.Parse(request.Substring(request.IndexOf("\r\n\r\n", StringComparison.Ordinal)));
            Assert.DoesNotContain("$", xml.ToString());
            return xml;
        }

        [Fact]
        public async Task Read_authorized_and_blacklist_events_are_posted_as_their_filled_templates_with_the_gps_fix()
        {
            Environment.SetEnvironmentVariable("GPS_FIX", "40.5,-3.25");
            try
            {
                _host = new NotificationHost(Database);
            }
            finally
            {
                Environment.SetEnvironmentVariable("GPS_FIX", null);
            }
            Target(1);

            _host.Publish(new PlateReadedEvent(NotificationHost.Plate("READ1"), 1));
            var read = await Received();
            Assert.Equal("event", read.Name.LocalName);
            Assert.Equal("READ1", (string)read.Element("platenumber"));
            Assert.Equal("cam-1", (string)read.Element("cameraid"));
            Assert.Equal(new[] { "10", "20", "40", "120" }, new[] { "top", "left", "bottom", "right" }.Select(k => (string)read.Element(k)));
            Assert.Equal(40.5.ToString(), (string)read.Element("latitude"));
            Assert.Equal((-3.25).ToString(), (string)read.Element("longitude"));
            var image = Convert.FromBase64String((string)read.Element("base64jpeg"));
            Assert.Equal(image.Length.ToString(), (string)read.Element("sizeinbytes"));

            _host.Publish(new PlateAuthorizedEvent(NotificationHost.Plate("AUTH1"), 1));
            var authorized = await Received();
            Assert.Equal("authorized", authorized.Name.LocalName);
            Assert.Equal("AUTH1", (string)authorized.Element("platenumber"));
            Assert.Equal(40.5.ToString(), (string)authorized.Element("latitude"));

            _host.Publish(new PlateBlacklistEvent(NotificationHost.Plate("BLACK1"), 1));
            var blacklist = await Received();
            Assert.Equal("blacklist", blacklist.Name.LocalName);
            Assert.Equal("BLACK1", (string)blacklist.Element("platenumber"));
            Assert.Equal(string.Format("{0:N2}", 0.1), (string)blacklist.Element("top"));
            Assert.Equal(string.Format("{0:N2}", 0.6), (string)blacklist.Element("right"));
            Assert.Equal((-3.25).ToString(), (string)blacklist.Element("longitude"));

            var withoutImage = NotificationHost.Plate("BLACK3");
            withoutImage.ImageOcr = null; // as 008 publishes it: the image is delivered by path
            _host.Publish(new PlateBlacklistEvent(withoutImage, 1));
            blacklist = await Received();
            Assert.Equal("BLACK3", (string)blacklist.Element("platenumber"));
            Assert.Equal((-3.25).ToString(), (string)blacklist.Element("longitude"));
            Assert.All(new[] { "top", "right", "width", "height", "sizeinbytes", "base64jpeg" }, k => Assert.Equal("", (string)blacklist.Element(k)));
        }

        [Fact]
        public async Task Without_target_or_template_nothing_is_sent_and_without_a_fix_no_position()
        {
            var blacklist = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "blacklist.xml");
            File.Move(blacklist, blacklist + ".away");
            try
            {
                _host = new NotificationHost(Database);
            }
            finally
            {
                File.Move(blacklist + ".away", blacklist);
            }
            Target(2);
            var plugin = _host.Container.Resolve<PostNotificationPlugin>();

            await plugin.HandleAsync(new PlateBlacklistEvent(NotificationHost.Plate("BLACK2"), 2));
            await plugin.HandleAsync(new PlateReadedEvent(NotificationHost.Plate("NOTARGET"), 3));
            Assert.False(_endpoint.Pending);

            _host.Publish(new PlateReadedEvent(NotificationHost.Plate("READ2"), 2));
            var read = await Received();
            Assert.Equal("READ2", (string)read.Element("platenumber"));
            Assert.Equal("", (string)read.Element("latitude"));
            Assert.Equal("", (string)read.Element("longitude"));
        }
    }
}
