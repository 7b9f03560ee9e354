/*
 * Carries the JSON body posted to the Pushbullet pushes endpoint. PushbulletService fills one per
 * target device and leaves device_iden unset when no device list is given.
 */
namespace Pelrarix.plugin.HelixServer.Services.Pushbullet
{
    public class PushRequest
    {
        public PushTypes type { get; set; }
        public string title { get; set; }
        public string body { get; set; }
        public string url { get; set; }
        public string file_name { get; set; }
        public string file_type { get; set; }
        public string file_url { get; set; }
        public string device_iden { get; set; }
    }
}
