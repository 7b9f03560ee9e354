using System;
using System.Linq;
using TorneRo;
using Xunit;

namespace TorneRo.Tests
{
    public class VideoSourceTests
    {
        private class FileSource : VideoSourceData
        {
            public FileSource() : base(EnumSourceType.VIDEO_FILE) { }
            public FileSource(FileSource other) : base(other) { }
            public override IVideoGrabber VideoGrabber => null;
            public override string ID => "file";
            public override object Clone() => new FileSource(this);
        }

        [Fact]
        public void DescriptorTablesNameEachTypeOnceAndFindTheSourcesOwn()
        {
            var descriptors = VideoSourceData.VideoSourceDescriptors;
            Assert.Equal(descriptors.Length, descriptors.Select(d => d.Description).Distinct().Count());
            Assert.Equal(descriptors.Length, descriptors.Distinct().Count());
            Assert.Equal("VIDEO_FILE", new FileSource().VideoSourceDescriptor.ToString());
            Assert.Equal(EnumSourceInputConfig.VIDEOFILE, new FileSource().VideoSourceDescriptor.InputConfig);
            Assert.Equal(EnumSourceInputConfig.CAMERAID, descriptors.Single(d => d.Description == "IDSUEYE").InputConfig);
            Assert.Equal(new VideoSourceDescriptor("other name", EnumSourceType.CAMERA_AXIS, EnumSourceInputConfig.NONE),
                         descriptors.Single(d => d.Description == "AXIS"));
            Assert.Equal(new[] { "MJPEG", "RTSP", "OTHER" }, VideoSourceData.StreamProtocolDescriptors.Select(p => p.ToString()));
        }

        [Fact]
        public void CopiedSourceKeepsItsSettings()
        {
            var source = new FileSource { ResolutionWidth = 640, ResolutionHeight = 480, FPS = 12, IsAlpr = false };
            var copy = (FileSource)source.Clone();
            Assert.Equal(EnumSourceType.VIDEO_FILE, copy.StreamType);
            Assert.Equal(new object[] { 640, 480, 12, false }, new object[] { copy.ResolutionWidth, copy.ResolutionHeight, copy.FPS, copy.IsAlpr });
            Assert.True(new FileSource().IsAlpr);
        }

        [Fact]
        public void FrameValidityFollowsItsSubtypeAndTransferHandsItOverOnce()
        {
            var frame = new VideoFrame();
            frame.SetInfo(new byte[4 * 2 * 3], 4, 2, 100, true, 0, VideoFormatGuid.BGR24, false);
            Assert.True(frame.IsValid);
            frame.SetInfo(new byte[4 * 2 * 3], 4, 2, 100, true, 0, VideoFormatGuid.Y800, false);
            Assert.False(frame.IsValid);
            frame.SetInfo(new byte[10], 4, 2, 100, true, 0, VideoFormatGuid.MJPEG, false);
            Assert.True(frame.IsValid);
            frame.SetInfo(null, 4, 2, 100, true, 0, VideoFormatGuid.MJPEG, false);
            Assert.False(frame.IsValid);

            frame.SetInfo(new byte[8], 4, 2, 100, true, 0, VideoFormatGuid.Y800, false);
            var other = new VideoFrame();
            frame.Transfer(other);
            Assert.True(other.IsValid);
            Assert.Equal(100, other.Timestamp);
            Assert.Equal(VideoFormatGuid.Y800, other.Subtype);
            Assert.False(frame.IsValid);
            Assert.Null(frame.Image);
        }
    }
}
