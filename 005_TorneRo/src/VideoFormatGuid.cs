using System;

namespace TorneRo
{
    // DirectShow media subtypes of the frames a grabber hands over (VideoFrame.Subtype).
    public static class VideoFormatGuid
    {
        public static readonly Guid MJPEG = new Guid("47504A4D-0000-0010-8000-00AA00389B71");
        public static readonly Guid Y800 = new Guid("30303859-0000-0010-8000-00AA00389B71");
        public static readonly Guid BGR24 = new Guid("E436EB7D-524F-11CE-9F53-0020AF0BA770");
        public static readonly Guid YUY2 = new Guid("32595559-0000-0010-8000-00AA00389B71");
    }
}
