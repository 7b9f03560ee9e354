using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using Pelrarix.Framework.Tests;

namespace SollaRix.Tests
{
    // A loopback MJPEG-over-HTTP camera: it draws JPEGs of varied size and streams them at a set rate,
    // asking for Basic credentials, and remembers the path and credentials it was asked with.
    internal sealed class FakeCamera : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener { AuthenticationSchemes = AuthenticationSchemes.Basic };
        public readonly int Port;
        public readonly ConcurrentDictionary<string, bool> Sent = new ConcurrentDictionary<string, bool>();
        public string Path;
        public string Credentials;

        public FakeCamera(int width, int height, int fps)
        {
            Port = Loopback.FreePort();
            _listener.Prefixes.Add($"http://127.0.0.1:{Port}/");
            _listener.Start();
            new Thread(() =>
            {
                try { while (true) { var context = _listener.GetContext(); ThreadPool.QueueUserWorkItem(_ => Stream(context, width, height, fps)); } }
                catch (Exception) { }
            }) { IsBackground = true }.Start();
        }

        private void Stream(HttpListenerContext context, int width, int height, int fps)
        {
            Path = context.Request.RawUrl;
            var identity = (HttpListenerBasicIdentity)context.User.Identity;
            Credentials = identity.Name + ":" + identity.Password;
            context.Response.ContentType = "multipart/x-mixed-replace; boundary=frame";
            try
            {
                using (var output = context.Response.OutputStream)
                    for (var i = 0; _listener.IsListening; i++)
                    {
                        var jpeg = Draw(width, height, i);
                        Sent[Convert.ToBase64String(jpeg)] = true;
                        var header = Encoding.ASCII.GetBytes($"--frame\r\nContent-Type: image/jpeg\r\nContent-Length: {jpeg.Length}\r\n\r\n");
                        output.Write(header, 0, header.Length);
                        output.Write(jpeg, 0, jpeg.Length);
                        output.Write(new byte[] { 13, 10 }, 0, 2);
                        output.Flush();
                        Thread.Sleep(1000 / fps);
                    }
            }
            catch (Exception) { }
        }

        // Each frame has a different number of stripes, so its JPEG has another length.
        private static byte[] Draw(int width, int height, int index)
        {
            using (var bitmap = new Bitmap(width, height))
            using (var graphics = Graphics.FromImage(bitmap))
            using (var jpeg = new MemoryStream())
            {
                graphics.Clear(Color.White);
                for (var x = 0; x < index % 16; x++) graphics.FillRectangle(Brushes.Black, x * 4, 0, 2, height);
                bitmap.Save(jpeg, ImageFormat.Jpeg);
                return jpeg.ToArray();
            }
        }

        public void Dispose() => _listener.Close();
    }
}
