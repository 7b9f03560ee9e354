// Stand-in for the MV IP Camera Source, a third-party DirectShow filter (COM interfaces in 020
// MVIPCameraSource): it pulls an MJPEG stream (multipart/x-mixed-replace) over HTTP from URL, answers
// the camera's Basic or Digest challenge with the URL's user and password, gives up on a silent camera
// after Timeout seconds, and delivers each JPEG as an MJPG sample. A lost stream is reopened each second.
using System;
using System.IO;
using System.Net;
using System.Text;
using MVIPCameraSource;

namespace DirectShowLib
{
    internal class IPCameraSource : SourceFilter, IMVIPCameraSource3
    {
        internal static readonly Guid Clsid = new Guid("6936D0E3-2723-4501-AF75-2876CF3A4E2C");
        private HttpWebRequest _request;
        private _MV_SOCKET_STATE _state;
        private int _reconnects;
        private long _bytes;
        private long _images;

        public IPCameraSource() : base(Clsid) { }

        public string URL { get; set; }
        public string Domain { get; set; }
        public string Address { get; set; }
        public int Port { get; set; }
        public string CGIFile { get; set; }
        public string CGIParameters { get; set; }
        public string User { get; set; }
        public string Password { get; set; }
        public int Timeout { get; set; }
        public bool EnableAudio { get; set; }
        public string LostConnectionText { get; set; }
        public int TimestampMode { get; set; }

        public int GetSocketState() => (int)_state;
        public int GetNumOfReconnects() => _reconnects;
        public long GetKBReceived() => _bytes / 1024;
        public long GetNumOfPackets() => _images;
        public int GetCurrentBPS() => GetAverageBPS();
        public int GetAverageBPS() => (int)(_bytes * 8 / Math.Max(Graph.Clock.Elapsed.TotalSeconds, 1));
        public long GetNumImages() => _images;
        public double GetFPS() => _images / Math.Max(Graph.Clock.Elapsed.TotalSeconds, 1);
        public void Reconnect() => _request?.Abort();
        public void ResetStatistics() { _reconnects = 0; _bytes = _images = 0; }
        public bool IsInitialized() => URL != null;

        // The size of the camera's pictures, read from the first one when the pin is connected.
        internal override Format OutputFormat()
        {
            try
            {
                var image = ReadPart(Open()) ?? throw new EndOfStreamException("The camera sent no image");
                return JpegFormat(image);
            }
            finally
            {
                _request.Abort();
            }
        }

        protected override void Stream()
        {
            while (!Stopping)
            {
                try
                {
                    var stream = Open();
                    _state = _MV_SOCKET_STATE.MV_SOCKET_RECEIVING;
                    byte[] image;
                    while (!Stopping && (image = ReadPart(stream)) != null)
                    {
                        _images++;
                        _bytes += image.Length;
                        Deliver(image, image.Length, Graph.Clock.Elapsed.TotalSeconds);
                    }
                }
                catch (Exception)
                {
                    // Camera gone, refused, timed out or sent garbage: the stream is reopened.
                }
                finally
                {
                    _request?.Abort();
                }
                _state = _MV_SOCKET_STATE.MV_SOCKET_DISCONNECTED;
                if (!StopSignal.WaitOne(1000)) _reconnects++;
            }
        }

        protected override void Abort() => _request?.Abort();

        private Stream Open()
        {
            var uri = new Uri(URL);
            var request = (HttpWebRequest)WebRequest.Create(uri);
            if (uri.UserInfo.Length > 0)
            {
                var user = uri.UserInfo.Split(new[] { ':' }, 2);
                request.Credentials = new NetworkCredential(Uri.UnescapeDataString(user[0]), user.Length > 1 ? Uri.UnescapeDataString(user[1]) : "");
            }
            if (Timeout > 0) request.Timeout = request.ReadWriteTimeout = Timeout * 1000;
            _request = request;
            var response = request.GetResponse();
            _state = _MV_SOCKET_STATE.MV_SOCKET_CONNECTED;
            return new BufferedStream(response.GetResponseStream());
        }

        // One part of the multipart stream: its headers, then Content-Length bytes or, without that
        // header, the bytes up to the JPEG end marker. Null at the end of the stream.
        private static byte[] ReadPart(Stream stream)
        {
            var length = -1;
            var headers = false;
            string line;
            while ((line = ReadLine(stream)) != null && (line.Length > 0 || !headers))
            {
                var colon = line.IndexOf(':');
                if (colon < 0) continue;
                headers = true;
                if (line.Substring(0, colon).Trim().Equals("Content-Length", StringComparison.OrdinalIgnoreCase))
                    length = int.Parse(line.Substring(colon + 1).Trim());
            }
            if (line == null) return null;
            if (length >= 0)
            {
                var image = new byte[length];
                return ReadFully(stream, image) ? image : null;
            }
            var jpeg = new MemoryStream();
            for (int previous = 0, b; (b = stream.ReadByte()) >= 0; previous = b)
            {
                jpeg.WriteByte((byte)b);
                if (previous == 0xFF && b == 0xD9) return jpeg.ToArray();
            }
            return null;
        }

        private static string ReadLine(Stream stream)
        {
            var line = new StringBuilder();
            for (int b; (b = stream.ReadByte()) >= 0;)
            {
                if (b == '\n') return line.ToString().TrimEnd('\r');
                line.Append((char)b);
            }
            return null;
        }

        // Width and height from the JPEG's start-of-frame segment.
        private static Format JpegFormat(byte[] jpeg)
        {
            for (var i = 2; i + 8 < jpeg.Length; i += 2 + (jpeg[i + 2] << 8 | jpeg[i + 3]))
            {
                var marker = jpeg[i + 1];
                if (marker >= 0xC0 && marker <= 0xCF && marker != 0xC4 && marker != 0xC8 && marker != 0xCC)
                    return new Format { SubType = MediaSubType.MJPG, Width = jpeg[i + 7] << 8 | jpeg[i + 8], Height = jpeg[i + 5] << 8 | jpeg[i + 6] };
            }
            throw new InvalidDataException("The camera's image has no JPEG frame header");
        }
    }
}
