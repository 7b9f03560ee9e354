/*
 * Defines the settings shared by all video sources and the static tables that label each source
 * type and stream protocol. Each concrete source fixes its EnumSourceType at construction, finds
 * its label and input kind in VideoSourceDescriptors by that type, and supplies its own grabber,
 * identifier and Clone. The protected copy constructor lets those Clone implementations copy the
 * base settings first.
 */
using System;
using System.Linq;

using TorneRo;

namespace TorneRo
{
    public enum EnumStreamProtocol
    {
        STREAM_MJPEG,
        STREAM_RTSP,
        OTHER
    }

    /// <summary>
    /// Values are explicit and not contiguous (3, 11, 29 and 35 are skipped), so reordering or
    /// renumbering members would change the integer each name stands for.
    /// </summary>
    public enum EnumSourceType
    {
        CONNECTION_URL = 0,
        CAMERA_ACTI = 1,
        CAMERA_ARECONT = 2,
        CAMERA_AVIGILON = 4,
        CAMERA_AXIS = 5,
        CAMERA_BASLER_ACE = 6,
        CAMERA_BIOSIS = 7,
        CAMERA_BOSCH = 8,
        CAMERA_DAHUA = 9,
        CAMERA_DIVIOTEC = 10,
        CAMERA_RTSP = 12,
        CAMERA_HITACHI = 13,
        CAMERA_HIKVISION = 14,
        CAMERA_HONEYWELL = 15,
        CAMERA_IDIS = 16,
        CAMERA_INDIGOVISION = 17,
        CAMERA_UEYE = 18,
        CAMERA_LIDERA = 19,
        CAMERA_LUMENERA = 20,
        CAMERA_MAV_HD = 21,
        CAMERA_MOBOTIX_DUAL = 22,
        CAMERA_MOBOTIX_MONO = 23,
        CAMERA_MOBOTIX_LEFT = 24,
        CAMERA_MOBOTIX_RIGHT = 25,
        CAMERA_PANASONIC = 26,
        CAMERA_PELCO = 27,
        CAMERA_SAMSUNG = 28,
        CAMERA_SENTINEL = 30,
        CAMERA_SONY = 31,
        CAMERA_VACRON = 32,
        CAMERA_VIVOTEK = 33,
        VIDEO_FILE = 34,
        VMS_VCN = 36 //Huawei
    }

  

    /// <summary>
    /// Says which kind of input a source needs, and each entry in VideoSourceDescriptors pairs a
    /// source type with one of these.
    /// </summary>
    public enum EnumSourceInputConfig
    {
        NONE,
        IPCAMERA,
        VIDEOFILE,
        CAMERAID,
        VMS
    }

    /// <summary>
    /// Static fields are not serialized with an instance, so neither lookup table travels with
    /// serialized data; only the instance properties do.
    /// </summary>
    [Serializable]
    public abstract class VideoSourceData : ICloneable
    {
        /// <summary>
        /// Lookup table of display labels, with one entry per EnumStreamProtocol member.
        /// </summary>
        public static StreamProtocolDescriptor[] StreamProtocolDescriptors = new StreamProtocolDescriptor[]
        {
            new StreamProtocolDescriptor("MJPEG",EnumStreamProtocol.STREAM_MJPEG),
            new StreamProtocolDescriptor("RTSP",EnumStreamProtocol.STREAM_RTSP),
            new StreamProtocolDescriptor("OTHER",EnumStreamProtocol.OTHER)
        };

        /// <summary>
        /// Has one entry per EnumSourceType member except CONNECTION_URL, so the
        /// VideoSourceDescriptor property returns null for that type. A new member without an entry
        /// also gives null, and two entries for one type make that lookup throw.
        /// </summary>
        public static VideoSourceDescriptor[] VideoSourceDescriptors = new VideoSourceDescriptor[]
        {
            new VideoSourceDescriptor("ACTI",EnumSourceType.CAMERA_ACTI,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("ARECONT",EnumSourceType.CAMERA_ARECONT,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("AVIGILON",EnumSourceType.CAMERA_AVIGILON,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("AXIS",EnumSourceType.CAMERA_AXIS,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("BASLER_ACE",EnumSourceType.CAMERA_BASLER_ACE,EnumSourceInputConfig.CAMERAID),
            new VideoSourceDescriptor("BIOSIS",EnumSourceType.CAMERA_BIOSIS,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("BOSCH",EnumSourceType.CAMERA_BOSCH,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("DAHUA",EnumSourceType.CAMERA_DAHUA,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("DIVIOTEC",EnumSourceType.CAMERA_DIVIOTEC,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("GENERIC",EnumSourceType.CAMERA_RTSP,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("HITACHI",EnumSourceType.CAMERA_HITACHI,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("HIKVISION",EnumSourceType.CAMERA_HIKVISION,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("HONEYWELL",EnumSourceType.CAMERA_HONEYWELL,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("IDIS",EnumSourceType.CAMERA_IDIS,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("INDIGOVISION",EnumSourceType.CAMERA_INDIGOVISION,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("IDSUEYE",EnumSourceType.CAMERA_UEYE,EnumSourceInputConfig.CAMERAID),
            new VideoSourceDescriptor("LIDERA",EnumSourceType.CAMERA_LIDERA,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("LUMENERA",EnumSourceType.CAMERA_LUMENERA,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("MAV_HD",EnumSourceType.CAMERA_MAV_HD,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("MOBOTIX_DUAL",EnumSourceType.CAMERA_MOBOTIX_DUAL,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("MOBOTIX_SINGLE",EnumSourceType.CAMERA_MOBOTIX_MONO,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("MOBOTIX_LEFT",EnumSourceType.CAMERA_MOBOTIX_LEFT,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("MOBOTIX_RIGHT",EnumSourceType.CAMERA_MOBOTIX_RIGHT,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("PANASONIC",EnumSourceType.CAMERA_PANASONIC,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("PELCO",EnumSourceType.CAMERA_PELCO,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("SAMSUNG",EnumSourceType.CAMERA_SAMSUNG,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("SENTINEL",EnumSourceType.CAMERA_SENTINEL,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("SONY",EnumSourceType.CAMERA_SONY,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("VACRON",EnumSourceType.CAMERA_VACRON,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("VIVOTEK",EnumSourceType.CAMERA_VIVOTEK,EnumSourceInputConfig.IPCAMERA),
            new VideoSourceDescriptor("VIDEO_FILE",EnumSourceType.VIDEO_FILE,EnumSourceInputConfig.VIDEOFILE),
            new VideoSourceDescriptor("HUAWEI_VCN",EnumSourceType.VMS_VCN,EnumSourceInputConfig.VMS)
        };

        /// <summary>
        /// Set only by the constructors, so a source's type cannot change after creation.
        /// </summary>
        public EnumSourceType StreamType { get; private set; }
        public int ResolutionWidth { get; set; }
        public int ResolutionHeight { get; set; }
        public int FPS { get; set; }
        public bool IsAlpr { get; set; }

        /// <summary>
        /// New sources start with zero resolution and FPS and with IsAlpr turned on.
        /// </summary>
        protected VideoSourceData(EnumSourceType sourceType)
        {
            StreamType = sourceType;
            ResolutionWidth = 0;
            ResolutionHeight = 0;
            FPS = 0;
            IsAlpr = true;
        }

        /// <summary>
        /// Copies the five base settings from obj, so derived Clone methods can chain to this and
        /// then copy their own fields; a null obj throws NullReferenceException.
        /// </summary>
        protected VideoSourceData(VideoSourceData obj)
        {
            this.StreamType = obj.StreamType;
            this.ResolutionHeight = obj.ResolutionHeight;
            this.ResolutionWidth = obj.ResolutionWidth;
            this.FPS = obj.FPS;
            this.IsAlpr = obj.IsAlpr;
        }

        /// <summary>
        /// Recomputed on each read by scanning the table for StreamType. SingleOrDefault returns
        /// null when nothing matches and throws InvalidOperationException when more than one entry
        /// matches.
        /// </summary>
        public VideoSourceDescriptor VideoSourceDescriptor
        {
            get
            {
                return VideoSourceDescriptors.Where(s => s.SourceType == this.StreamType).SingleOrDefault();
            }
        }

        /// <summary>
        /// Abstract, so each concrete source decides which IVideoGrabber implementation serves its
        /// StreamType.
        /// </summary>
        public abstract IVideoGrabber VideoGrabber
        {
            get;
        }

        public abstract String ID
        {
            get;
        }

        /// <summary>
        /// Must return a copy of the derived type, and the protected copy constructor covers the
        /// base fields.
        /// </summary>
        public abstract object Clone();
    }
}
