/*
 * Stores one notification target per plate reader: host, port and HTTP path for the POST, a camera
 * id placed into messages, and the plate reader, loaded lazily.
 */
using Marr.Data;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.PlateReaders;

namespace Pelrarix.plugin.PostNotification
{
    public class PostNotificationModel : ModelBase
    {
        public int PlateReaderId { get; set; }

        public string Host { get; set; }

        public int Port { get; set; }

        public string Path { get; set; }

        public string CameraId { get; set; }

        public LazyLoaded<PlateReader> PlateReader { get; set; }
    }
}
