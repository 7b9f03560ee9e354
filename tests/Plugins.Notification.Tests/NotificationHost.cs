using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using BeldeNix;
using Pelrarix.Framework.Tests;
using SyriRen;
using Xunit;

namespace Plugins.Notification.Tests
{
    /// <summary>The framework started as 023 does, with the plug-ins beside the tests, on the test class's own database.</summary>
    public sealed class NotificationHost : TestHost
    {
        public NotificationHost(string database)
        {
            Start(database);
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
