using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using BeldeNix;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Messaging;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.Host;
using SyriRen;
using Xunit;

namespace Plugins.Notification.Tests
{
    /// <summary>The framework started as 023 does, with the plug-ins beside the tests, on the test class's own database.</summary>
    public sealed class NotificationHost : IDisposable
    {
        private static readonly ConcurrentDictionary<string, bool> Dropped = new ConcurrentDictionary<string, bool>();
        private readonly string _data = TestDb.TempFolder();

        public NotificationHost(string database)
        {
            Dropped.GetOrAdd(database, d => { TestDb.Drop(d); return true; });
            var ctx = new StartupContext("data=" + _data, "dbhost=127.0.0.1");
            new ConfigFileProvider(new AppFolderInfo(ctx)).SetValue("MainDBName", database);
            Bootstrap.Start(ctx, null, c => Container = c, null);
        }

        public IContainer Container { get; private set; }

        public void Publish<T>(T message) where T : class, IEvent
        {
            Container.Resolve<IEventAggregator>().PublishEvent(message);
        }

        public void Dispose()
        {
            Publish(new ApplicationShutdownRequested());
            Directory.Delete(_data, true);
        }

        public static AlprPlate Plate(string number)
        {
            return new AlprPlate(DateTime.Now.Ticks / TimeSpan.TicksPerMillisecond)
            {
                PlateNumber = number,
                PlateCountry = "ES",
                GlobalConfidence = 87.5,
                ProcessingTimeOCR = 35,
                PlatePosition = new[] { 20, 10, 120, 40 },
                ImageOcr = VxImage.vxCreateFromGray8(new byte[200 * 100], 200, 100)
            };
        }
    }

    /// <summary>An HTTP endpoint on a free loopback port: answers each request 200 and hands over its head and body.</summary>
    public sealed class LoopbackEndpoint : IDisposable
    {
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);

        public LoopbackEndpoint()
        {
            _listener.Start();
        }

        public int Port
        {
            get { return ((IPEndPoint)_listener.LocalEndpoint).Port; }
        }

        public bool Pending
        {
            get { return _listener.Pending(); }
        }

        public async Task<string> Receive()
        {
            var accept = _listener.AcceptTcpClientAsync();
            Assert.True(await Task.WhenAny(accept, Task.Delay(TimeSpan.FromSeconds(30))) == accept, "nothing was posted");
            using (var client = await accept)
            {
                client.ReceiveTimeout = 10000;
                var stream = client.GetStream();
                var head = new StringBuilder();
                int b;
                while (!head.ToString().EndsWith("\r\n\r\n") && (b = stream.ReadByte()) >= 0) head.Append((char)b);
                Func<string, Task> answer = text => stream.WriteAsync(Encoding.ASCII.GetBytes(text), 0, text.Length);
                if (Regex.IsMatch(head.ToString(), "^Expect: 100-continue", RegexOptions.Multiline | RegexOptions.IgnoreCase)) await answer("HTTP/1.1 100 Continue\r\n\r\n");
                var body = new byte[int.Parse(Regex.Match(head.ToString(), @"^Content-Length: (\d+)", RegexOptions.Multiline | RegexOptions.IgnoreCase).Groups[1].Value)];
                for (int read = 0, n = 1; read < body.Length && n > 0; read += n) n = await stream.ReadAsync(body, read, body.Length - read);
                await answer("HTTP/1.1 200 OK\r\nContent-Length: 0\r\nConnection: close\r\n\r\n");
                return head + Encoding.UTF8.GetString(body);
            }
        }

        public void Dispose()
        {
            _listener.Stop();
        }
    }
}
