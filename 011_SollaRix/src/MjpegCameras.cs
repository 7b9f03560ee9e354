namespace SollaRix
{
    // The MJPEG path of each vendor's cameras; where no vendor path is known here, the common /video.mjpg.
    public class ActiCamera : MjpegCamera { public ActiCamera() { UrlLocation = "/cgi-bin/encoder?GET_STREAM"; } }
    public class ArecontCamera : MjpegCamera { public ArecontCamera() { UrlLocation = "/mjpeg?res=full"; } }
    public class AvigilonCamera : MjpegCamera { public AvigilonCamera() { UrlLocation = "/media/cam0/mjpeg"; } }
    public class AxisCamera : MjpegCamera { public AxisCamera() { UrlLocation = "/axis-cgi/mjpg/video.cgi"; } }
    public class BiosisCamera : MjpegCamera { public BiosisCamera() { UrlLocation = "/video.mjpg"; } }
    public class BoschCamera : MjpegCamera { public BoschCamera() { UrlLocation = "/video.mjpg"; } }
    public class DahuaCamera : MjpegCamera { public DahuaCamera() { UrlLocation = "/cgi-bin/mjpg/video.cgi?channel=1&subtype=1"; } }
    public class DiviotecCamera : MjpegCamera { public DiviotecCamera() { UrlLocation = "/video.mjpg"; } }
    public class GenericCamera : MjpegCamera { public GenericCamera() { UrlLocation = "/"; } }
    public class HitachiCamera : MjpegCamera { public HitachiCamera() { UrlLocation = "/video.mjpg"; } }
    public class HikvisionCamera : MjpegCamera { public HikvisionCamera() { UrlLocation = "/Streaming/channels/102/httppreview"; } }
    public class HoneywellCamera : MjpegCamera { public HoneywellCamera() { UrlLocation = "/video.mjpg"; } }
    public class IdisCamera : MjpegCamera { public IdisCamera() { UrlLocation = "/video.mjpg"; } }
    public class IndigoVisionCamera : MjpegCamera { public IndigoVisionCamera() { UrlLocation = "/video.mjpg"; } }
    public class LideraCamera : MjpegCamera { public LideraCamera() { UrlLocation = "/video.mjpg"; } }
    public class LumeneraCamera : MjpegCamera { public LumeneraCamera() { UrlLocation = "/video.mjpg"; } }
    public class MavHdCamera : MjpegCamera { public MavHdCamera() { UrlLocation = "/video.mjpg"; } }
    public class MobotixCamera : MjpegCamera { public MobotixCamera(string camera) { UrlLocation = "/control/faststream.jpg?stream=full" + camera; } }
    public class PanasonicCamera : MjpegCamera { public PanasonicCamera() { UrlLocation = "/nphMotionJpeg?Resolution=640x480&Quality=Standard"; } }
    public class PelcoCamera : MjpegCamera { public PelcoCamera() { UrlLocation = "/video.mjpg"; } }
    public class SamsungCamera : MjpegCamera { public SamsungCamera() { UrlLocation = "/cgi-bin/video.cgi?msubmenu=mjpg"; } }
    public class SentinelCamera : MjpegCamera { public SentinelCamera() { UrlLocation = "/video.mjpg"; } }
    public class SonyCamera : MjpegCamera { public SonyCamera() { UrlLocation = "/image"; } }
    public class VacronCamera : MjpegCamera { public VacronCamera() { UrlLocation = "/video.mjpg"; } }
    public class VivotekCamera : MjpegCamera { public VivotekCamera() { UrlLocation = "/video.mjpg"; } }
}
