using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

namespace HelixServer.Processing.Tests
{
    /// <summary>An SMTP server on loopback keeping each message it takes: its RCPT lines, then its data.</summary>
    internal sealed class SmtpSink : IDisposable
    {
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        public readonly ConcurrentQueue<string> Messages = new ConcurrentQueue<string>();

        public SmtpSink()
        {
            _listener.Start();
            Task.Run(() =>
            {
                try
                {
                    while (true)
                    {
                        var client = _listener.AcceptTcpClient();
                        Task.Run(() => Serve(client));
                    }
                }
                catch (Exception) { }
            });
        }

        public int Port => ((IPEndPoint)_listener.LocalEndpoint).Port;

        private void Serve(TcpClient client)
        {
            using (client)
            {
                var reader = new StreamReader(client.GetStream(), Encoding.UTF8);
                var writer = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\r\n" };
                var message = new StringBuilder();
                writer.WriteLine("220 sink");
                for (var line = reader.ReadLine(); line != null; line = reader.ReadLine())
                {
                    var command = line.ToUpperInvariant();
                    if (command.StartsWith("RCPT")) message.AppendLine(line);
                    if (command.StartsWith("QUIT"))
                    {
                        writer.WriteLine("221 bye");
                        return;
                    }
                    if (command.StartsWith("DATA"))
                    {
                        writer.WriteLine("354 go on");
                        while ((line = reader.ReadLine()) != null && line != ".") message.AppendLine(line);
                        Messages.Enqueue(message.ToString());
                        message.Clear();
                    }
                    writer.WriteLine("250 ok");
                }
            }
        }

        public void Dispose() => _listener.Stop();
    }

    /// <summary>An HTTP server on loopback recording each request ("METHOD path headers body") and answering Answer(path).</summary>
    internal sealed class HttpSink : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        public readonly ConcurrentQueue<string> Requests = new ConcurrentQueue<string>();
        public Func<string, (int Status, string Body)> Answer = path => (200, "{}");

        public HttpSink()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Url = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}";
            probe.Stop();
            _listener.Prefixes.Add(Url + "/");
            _listener.Start();
            Task.Run(() =>
            {
                try
                {
                    while (true)
                    {
                        var context = _listener.GetContext();
                        using (var reader = new StreamReader(context.Request.InputStream))
                            Requests.Enqueue($"{context.Request.HttpMethod} {context.Request.Url.AbsolutePath} {context.Request.Headers} {reader.ReadToEnd()}");
                        var (status, body) = Answer(context.Request.Url.AbsolutePath);
                        context.Response.StatusCode = status;
                        var bytes = Encoding.UTF8.GetBytes(body);
                        if (status != 204) context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        context.Response.Close();
                    }
                }
                catch (Exception) { }
            });
        }

        public string Url { get; }

        public void Dispose() => _listener.Close();
    }
}
