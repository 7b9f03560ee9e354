using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;

namespace AccessActuators.Tests
{
    /// <summary>A Modbus TCP device on loopback: coils at PDU addresses, read coils (0x01) and write single coil (0x05).</summary>
    internal sealed class ModbusServer : IDisposable
    {
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly ConcurrentBag<TcpClient> _clients = new ConcurrentBag<TcpClient>();
        public readonly bool[] Coils = new bool[32];
        public readonly ConcurrentQueue<(int Function, int Address, int Value)> Requests = new ConcurrentQueue<(int, int, int)>();
        public bool Refuse;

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

    /// <summary>An HTTP device on loopback asking for Basic credentials; records each request and answers <see cref="Status"/>.</summary>
    internal sealed class HttpDevice : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener { AuthenticationSchemes = AuthenticationSchemes.Basic };
        public readonly List<(string Method, string Path, string Body, string User, string Password)> Requests =
            new List<(string, string, string, string, string)>();
        public int Status = 200;

        public HttpDevice()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            _listener.Prefixes.Add($"http://127.0.0.1:{Port}/");
            _listener.Start();
            Task.Run(() =>
            {
                try
                {
                    while (true)
                    {
                        var context = _listener.GetContext();
                        var identity = (HttpListenerBasicIdentity)context.User.Identity;
                        using (var reader = new StreamReader(context.Request.InputStream))
                            lock (Requests)
                                Requests.Add((context.Request.HttpMethod, context.Request.Url.PathAndQuery, reader.ReadToEnd(),
                                              identity.Name, identity.Password));
                        context.Response.StatusCode = Status;
                        context.Response.Close();
                    }
                }
                catch (Exception) { }
            });
        }

        public int Port { get; }

        public void Dispose() => _listener.Close();
    }
}
