using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using SollaRix.VideoData;
using TorneRo;
using Xunit;

namespace SollaRix.Tests
{
    public class SollaRixTests
    {
        private static List<VideoFrame> Collect(IVideoGrabber grabber, double seconds, int enough = int.MaxValue)
        {
            var frames = new List<VideoFrame>();
            for (var clock = Stopwatch.StartNew(); clock.Elapsed.TotalSeconds < seconds && frames.Count < enough; Thread.Sleep(5))
            {
                var frame = new VideoFrame();
                if (grabber.GetLastFrame(ref frame)) frames.Add(frame);
            }
            return frames;
        }

        private static CameraIPData Camera(EnumSourceType type, EnumStreamProtocol protocol, FakeCamera camera)
        {
            return new CameraIPData(type, protocol) { IP = "127.0.0.1", Port = camera.Port, User = "admin", Password = "s3cret" };
        }

        [Fact]
        public void IpCameraGivesWholeJpegsFromTheVendorPathWithCredentials()
        {
            using (var camera = new FakeCamera(64, 48, 25))
            {
                var data = Camera(EnumSourceType.CAMERA_AXIS, EnumStreamProtocol.STREAM_MJPEG, camera);
                using (var grabber = data.VideoGrabber)
                {
                    Assert.True(grabber.Load(data));
                    grabber.Play();
                    var frames = Collect(grabber, 10, 5);
                    Assert.Equal(5, frames.Count);
                    Assert.All(frames, f =>
                    {
                        Assert.Equal(new[] { 64, 48 }, new[] { f.Width, f.Height });
                        Assert.Equal(VideoFormatGuid.MJPEG, f.Subtype);
                        Assert.True(camera.Sent.ContainsKey(Convert.ToBase64String(f.Image)));
                    });
                }
                Assert.Equal("/axis-cgi/mjpg/video.cgi", camera.Path);
                Assert.Equal("admin:s3cret", camera.Credentials);
            }
        }

        [Fact]
        public void IpCameraFramesAreCappedAtTheConfiguredFps()
        {
            using (var camera = new FakeCamera(32, 24, 50))
            {
                var data = Camera(EnumSourceType.CAMERA_SONY, EnumStreamProtocol.OTHER, camera);
                data.FPS = 10;
                using (var grabber = data.VideoGrabber)
                {
                    Assert.True(grabber.Load(data));
                    grabber.Play();
                    Assert.Single(Collect(grabber, 10, 1));
                    Assert.InRange(Collect(grabber, 2).Count, 1, 25);
                }
                Assert.Equal("/image", camera.Path);
            }
        }

        [Fact]
        public void VideoFileGivesBottomUpBgrFramesWithoutRowPadding()
        {
            var file = Path.Combine(Path.GetTempPath(), $"sollarix-{Guid.NewGuid():N}.mkv");
            try
            {
                using (var ffmpeg = Process.Start("ffmpeg", $"-v error -f lavfi -i color=c=red:s=30x20:r=10:d=3,drawbox=y=10:w=30:h=10:color=blue:t=fill -c:v ffv1 {file}"))
                    ffmpeg.WaitForExit();
                var data = new VideoFileData(file);
                using (var grabber = data.VideoGrabber)
                {
                    Assert.True(grabber.Load(data));
                    grabber.Play();
                    var frames = Collect(grabber, 10, 3);
                    Assert.Equal(3, frames.Count);
                    Assert.All(frames, f =>
                    {
                        Assert.True(f.IsValid);
                        Assert.Equal(VideoFormatGuid.BGR24, f.Subtype);
                        Assert.Equal(30 * 20 * 3, f.Image.Length);
                        Assert.True(f.Image[0] > 200 && f.Image[2] < 60, "the first row is the bottom one, blue");
                        Assert.True(f.Image[f.Image.Length - 3] < 60 && f.Image[f.Image.Length - 1] > 200, "the last row is the top one, red");
                    });
                }
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void LoadRefusesSourcesWithoutAFilterOrFile()
        {
            var ueye = new CameraUEyeData("1");
            var rtsp = new CameraIPData(EnumSourceType.CAMERA_AXIS, EnumStreamProtocol.STREAM_RTSP);
            var missing = new VideoFileData("/nonexistent/video.mkv");
            using (var grabber = ueye.VideoGrabber)
            {
                Assert.StartsWith("Unknown camera", Assert.ThrowsAny<Exception>(() => grabber.Load(ueye)).Message);
                Assert.StartsWith("Unknown camera", Assert.ThrowsAny<Exception>(() => grabber.Load(rtsp)).Message);
                Assert.Throws<COMException>(() => grabber.Load(missing));
            }
        }
    }
}
