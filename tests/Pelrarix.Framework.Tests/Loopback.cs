using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

namespace Pelrarix.Framework.Tests
{
    internal static class Loopback
    {
        /// <summary>A loopback port that is free now.</summary>
        public static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }
    }

    /// <summary>A Modbus TCP device on loopback: coils at PDU addresses, read coils (0x01) and write single coil (0x05).</summary>
    internal sealed class ModbusServer : IDisposable
    {
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly ConcurrentBag<TcpClient> _clients = new ConcurrentBag<TcpClient>();
        public readonly bool[] Coils = new bool[32];
        public readonly ConcurrentQueue<(int Function, int Address, int Value)> Requests = new ConcurrentQueue<(int, int, int)>();
        public bool Refuse { get; set; }

        public ModbusServer()
        {
            _listener.Start();
            Task.Run(() =>
            {
                try
                {
                    while (true)
                    {
                        var client = _listener.AcceptTcpClient();
                        _clients.Add(client);
                        Task.Run(() => Serve(client.GetStream()));
                    }
                }
                catch (Exception) { }
            });
        }

        public int Port => ((IPEndPoint)_listener.LocalEndpoint).Port;
        public int Connections => _clients.Count;

        private void Serve(NetworkStream stream)
        {
            var request = new byte[12];
            try
            {
                while (Read(stream, request))
                {
                    int function = request[7], address = request[8] << 8 | request[9], value = request[10] << 8 | request[11];
                    Requests.Enqueue((function, address, value));
                    byte[] pdu;
                    if (Refuse)
                        pdu = new byte[] { (byte)(function | 0x80), 4 };
                    else if (function == 1)
                    {
                        pdu = new byte[2 + (value + 7) / 8];
                        pdu[0] = 1;
                        pdu[1] = (byte)(pdu.Length - 2);
                        for (int i = 0; i < value; i++)
                            if (Coils[address + i]) pdu[2 + i / 8] |= (byte)(1 << (i % 8));
                    }
                    else
                    {
                        Coils[address] = value == 0xFF00;
                        pdu = new byte[5];
                        Array.Copy(request, 7, pdu, 0, 5);
                    }
                    var answer = new byte[7 + pdu.Length];
                    Array.Copy(request, answer, 4);
                    answer[5] = (byte)(pdu.Length + 1);
                    answer[6] = request[6];
                    pdu.CopyTo(answer, 7);
                    stream.Write(answer, 0, answer.Length);
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        private static bool Read(Stream stream, byte[] buffer)
        {
            for (int read = 0, n; read < buffer.Length; read += n)
                if ((n = stream.Read(buffer, read, buffer.Length - read)) == 0) return false;
            return true;
        }

        public void Dispose()
        {
            _listener.Stop();
            foreach (var client in _clients) client.Close();
        }
    }

    /// <summary>
    /// An HTTP server on a free loopback port (asking for credentials of the given scheme): records each request and
    /// answers Answer(path).
    /// </summary>
    internal sealed class HttpSink : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        public readonly List<(string Method, string Path, string Headers, string Body, string User, string Password)> Requests =
            new List<(string, string, string, string, string, string)>();
        public Func<string, (int Status, string Body)> Answer = path => (200, "");

        public HttpSink(AuthenticationSchemes authentication = AuthenticationSchemes.Anonymous)
        {
            Port = Loopback.FreePort();
            Url = $"http://127.0.0.1:{Port}";
            _listener.AuthenticationSchemes = authentication;
            _listener.Prefixes.Add(Url + "/");
            _listener.Start();
            Task.Run(() =>
            {
                try
                {
                    while (true)
                    {
                        var context = _listener.GetContext();
                        var identity = context.User?.Identity as HttpListenerBasicIdentity;
                        using (var reader = new StreamReader(context.Request.InputStream))
                            lock (Requests)
                                Requests.Add((context.Request.HttpMethod, context.Request.Url.PathAndQuery, context.Request.Headers.ToString(),
                                              reader.ReadToEnd(), identity?.Name, identity?.Password));
                        var (status, body) = Answer(context.Request.Url.AbsolutePath);
                        context.Response.StatusCode = status;
                        var bytes = Encoding.UTF8.GetBytes(body);
                        if (bytes.Length > 0) context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        context.Response.Close();
                    }
                }
                catch (Exception) { }
            });
        }

        public int Port { get; }
        public string Url { get; }

        public void Dispose() => _listener.Close();
    }

    /// <summary>An SMTP server on loopback keeping each message it takes: its RCPT lines, then its data; the first one's data alone as Message.</summary>
    internal sealed class SmtpSink : IDisposable
    {
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly TaskCompletionSource<string> _first = new TaskCompletionSource<string>();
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
        public Task<string> Message => _first.Task;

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
                        var data = message.Length;
                        while ((line = reader.ReadLine()) != null && line != ".") message.AppendLine(line);
                        Messages.Enqueue(message.ToString());
                        _first.TrySetResult(message.ToString(data, message.Length - data));
                        message.Clear();
                    }
                    writer.WriteLine("250 ok");
                }
            }
        }

        public void Dispose() => _listener.Stop();
    }
}
