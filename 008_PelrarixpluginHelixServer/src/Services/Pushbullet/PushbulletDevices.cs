/*
 * Shapes the device list returned by the Pushbullet devices endpoint. GetDevices keeps only
 * entries whose iden and nickname are both non-blank.
 */
using System.Collections.Generic;

namespace Pelrarix.plugin.HelixServer.Services.Pushbullet
{
    public class PushbulletDeviceResponse
    {
        public List<PushbulletDevice> devices { get; set; }
    }

    public class PushbulletDevice
    {
        public string iden { get; set; }
        public string nickname { get; set; }
    }
}
