/*
 * Data classes that describe where video comes from: a media or .grf file, an IP camera, or one of
 * two camera kinds chosen by an id. Each class reports an ID: its file name, IP or camera id.
 * Through VideoGrabber, each returns a new SollaRix, which SollaRix.Load(VideoSourceData) fills
 * from these fields. Clone and the copy constructors duplicate the fields shown here.
 */
using System;
using TorneRo;

namespace SollaRix.VideoData
{

    public class CameraUEyeData : VideoSourceData, ICloneable
    {
        public string CameraId { get; set; }

        public CameraUEyeData(string cameraId) : base(EnumSourceType.CAMERA_UEYE)
        {
            CameraId = cameraId;
        }

        public CameraUEyeData(CameraUEyeData other) : base(EnumSourceType.CAMERA_UEYE)
        {
            CameraId = other.CameraId;
        }

        public override string ID => CameraId;

        /// <summary>
        /// Each read of this property creates a new, separate grabber with its own graph, so a
        /// caller keeps the instance it gets and disposes it when done.
        /// </summary>
        public override IVideoGrabber VideoGrabber => new SollaRix();

        public override object Clone()
        {
            return new CameraUEyeData(CameraId);
        }
    }
    [Serializable]
    public class CameraIPData : VideoSourceData, ICloneable, IComparable, IEquatable<CameraIPData>
    {
        public string IP { get; set; }

        public int Port { get; set; }

        public string User { get; set; }

        public string Password { get; set; }

        public EnumStreamProtocol StreamProtocol { get; set; }
        public int CodecChannel { get; set; }

        /// <summary>
        /// Gets or sets the timeout connection in milliseconds
        /// </summary>
        public int Timeout { get; set; }


        /// <summary>
        /// New IP sources start at 640x480, 10 fps, port 80, empty credentials, codec channel 0 and
        /// a 15000 ms timeout.
        /// </summary>
        public CameraIPData(EnumSourceType cameraType, EnumStreamProtocol streamProtocol) : base(cameraType)
        {
            ResolutionWidth = 640;
            ResolutionHeight = 480;
            FPS = 10;
            IP = "192.168.0.14"; //Default value
            Port = 80;
            User = "";
            Password = "";
            StreamProtocol = streamProtocol;
            CodecChannel = 0;
            Timeout = 15000;
        }

        /// <summary>
        /// Copies every property declared here; state held by the base class goes through the base
        /// copy constructor.
        /// </summary>
        public CameraIPData(CameraIPData obj) : base(obj)
        {
            ResolutionWidth = obj.ResolutionWidth;
            ResolutionHeight = obj.ResolutionHeight;
            FPS = obj.FPS;
            IP = obj.IP;
            Port = obj.Port;
            User = obj.User;
            Password = obj.Password;
            StreamProtocol = obj.StreamProtocol;
            CodecChannel = obj.CodecChannel;
            Timeout = obj.Timeout;
        }

    public override object Clone()
    {
      return new CameraIPData(this);
    }

        #region IComparable, IEquatable members

        /// <summary>
        /// Ordering looks only at IP, so two entries with the same IP but different ports compare
        /// as 0. An argument that is null or of another type compares against null, which
        /// string.CompareTo orders first, giving 1.
        /// </summary>
        public int CompareTo(object obj)
        {
            return IP.CompareTo((obj as CameraIPData)?.IP);
        }

        public bool Equals(CameraIPData other)
        {
            // Equality also uses IP alone, and Equals(null) is false because string.Equals(null)
            // is false.
            return IP.Equals(other?.IP);
        }

        #endregion

        public override string ID => IP;

        public override IVideoGrabber VideoGrabber => new SollaRix();
    }

    public class CameraBaslerAceData : VideoSourceData, ICloneable
    {
        public string CameraId { get; set; }

        public CameraBaslerAceData(string cameraId) : base(EnumSourceType.CAMERA_BASLER_ACE)
        {
            CameraId = cameraId;
        }

        public CameraBaslerAceData(CameraBaslerAceData other) : base(EnumSourceType.CAMERA_BASLER_ACE)
        {
            CameraId = other.CameraId;
        }

        public override string ID => CameraId;

        public override IVideoGrabber VideoGrabber => new SollaRix();

        public override object Clone()
        {
            return new CameraBaslerAceData(CameraId);
        }

    }
    public class VideoFileData : VideoSourceData, ICloneable
    {
        public string Filename { get; set; }

        public VideoFileData(string filename) : base(EnumSourceType.VIDEO_FILE)
        {
            Filename = filename;
        }

        public VideoFileData(VideoFileData other) : base(EnumSourceType.VIDEO_FILE)
        {
            Filename = other.Filename;
        }
        public override string ID => Filename;

        public override IVideoGrabber VideoGrabber => new SollaRix();

        public override object Clone()
        {
            return new VideoFileData(Filename);
        }
    }
}
