using TorneRo;

namespace SollaRix
{
    /// <summary>
    /// Gives the source of a camera type: the vendor's MJPEG-over-HTTP camera, read by the MV IP camera source filter.
    /// There is no RTSP source filter and none for the USB cameras, so those give null.
    /// </summary>
    public static class ClsFactoryCam
    {
        public static IPelrarixSource CrearCamara(EnumSourceType type, EnumStreamProtocol protocol)
        {
            if (protocol == EnumStreamProtocol.STREAM_RTSP) return null;
            switch (type)
            {
                case EnumSourceType.CAMERA_ACTI: return new ActiCamera();
                case EnumSourceType.CAMERA_ARECONT: return new ArecontCamera();
                case EnumSourceType.CAMERA_AVIGILON: return new AvigilonCamera();
                case EnumSourceType.CAMERA_AXIS: return new AxisCamera();
                case EnumSourceType.CAMERA_BIOSIS: return new BiosisCamera();
                case EnumSourceType.CAMERA_BOSCH: return new BoschCamera();
                case EnumSourceType.CAMERA_DAHUA: return new DahuaCamera();
                case EnumSourceType.CAMERA_DIVIOTEC: return new DiviotecCamera();
                case EnumSourceType.CAMERA_RTSP: return new GenericCamera();
                case EnumSourceType.CAMERA_HITACHI: return new HitachiCamera();
                case EnumSourceType.CAMERA_HIKVISION: return new HikvisionCamera();
                case EnumSourceType.CAMERA_HONEYWELL: return new HoneywellCamera();
                case EnumSourceType.CAMERA_IDIS: return new IdisCamera();
                case EnumSourceType.CAMERA_INDIGOVISION: return new IndigoVisionCamera();
                case EnumSourceType.CAMERA_LIDERA: return new LideraCamera();
                case EnumSourceType.CAMERA_LUMENERA: return new LumeneraCamera();
                case EnumSourceType.CAMERA_MAV_HD: return new MavHdCamera();
                case EnumSourceType.CAMERA_MOBOTIX_DUAL: return new MobotixCamera("&camera=both");
                case EnumSourceType.CAMERA_MOBOTIX_MONO: return new MobotixCamera("");
                case EnumSourceType.CAMERA_MOBOTIX_LEFT: return new MobotixCamera("&camera=left");
                case EnumSourceType.CAMERA_MOBOTIX_RIGHT: return new MobotixCamera("&camera=right");
                case EnumSourceType.CAMERA_PANASONIC: return new PanasonicCamera();
                case EnumSourceType.CAMERA_PELCO: return new PelcoCamera();
                case EnumSourceType.CAMERA_SAMSUNG: return new SamsungCamera();
                case EnumSourceType.CAMERA_SENTINEL: return new SentinelCamera();
                case EnumSourceType.CAMERA_SONY: return new SonyCamera();
                case EnumSourceType.CAMERA_VACRON: return new VacronCamera();
                case EnumSourceType.CAMERA_VIVOTEK: return new VivotekCamera();
                default: return null;
            }
        }
    }
}
