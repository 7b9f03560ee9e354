// Stand-in for DirectShow's File Source (Async) with the decoders that intelligent connect puts behind
// it: Debian's ffmpeg decodes the file's video into bottom-up RGB24 frames, rows padded to 4 bytes as
// DirectShow gives them, delivered at the file's frame rate on the graph's clock.
using System;
using System.Diagnostics;
using System.Globalization;
using System.Runtime.InteropServices;

namespace DirectShowLib
{
    internal class FileSource : SourceFilter
    {
        internal static readonly Guid Clsid = new Guid("E436EBB5-524F-11CE-9F53-0020AF0BA770");
        internal string FileName;
        private Format _format;
        private double _fps;

        public FileSource() : base(Clsid) { }

        internal override Format OutputFormat()
        {
            string[] fields;
            using (var probe = Start("ffprobe", $"-v error -select_streams v:0 -show_entries stream=width,height,r_frame_rate -of csv=p=0 \"{FileName}\""))
                fields = probe.StandardOutput.ReadToEnd().Trim().Split(',', '/');
            if (fields.Length < 4) throw new COMException($"No video stream in {FileName}", unchecked((int)0x80040265));
            _fps = double.Parse(fields[2], CultureInfo.InvariantCulture) / double.Parse(fields[3], CultureInfo.InvariantCulture);
            return _format = new Format { SubType = MediaSubType.RGB24, Width = int.Parse(fields[0]), Height = int.Parse(fields[1]) };
        }

        protected override void Stream()
        {
            int row = _format.Width * 3, stride = (row + 3) & ~3, height = _format.Height;
            using (var ffmpeg = Start("ffmpeg", $"-nostdin -v error -i \"{FileName}\" -f rawvideo -pix_fmt bgr24 -vf vflip -"))
            {
                var frame = new byte[row * height];
                for (var n = 0; !Stopping && ReadFully(ffmpeg.StandardOutput.BaseStream, frame); n++)
                {
                    var buffer = new byte[stride * height];
                    for (var y = 0; y < height; y++) Buffer.BlockCopy(frame, y * row, buffer, y * stride, row);
                    while (!Stopping && (!Graph.Running || Graph.Clock.Elapsed.TotalSeconds < n / _fps)) StopSignal.WaitOne(5);
                    Deliver(buffer, buffer.Length, n / _fps);
                }
                if (!ffmpeg.HasExited) ffmpeg.Kill();
            }
        }

        private static Process Start(string program, string arguments)
        {
            return Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false, RedirectStandardOutput = true });
        }
    }
}
