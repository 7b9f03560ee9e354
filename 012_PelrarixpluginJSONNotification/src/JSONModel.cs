/*
 * Persisted notification target for one plate reader: the URL to post to, the camera id placed
 * into messages, and optional basic-auth credentials.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.PlateReaders;
using Marr.Data;

namespace Pelrarix.plugin.JSONNotification
{
    public class JSONModel : ModelBase
    {
        public int PlateReaderId { get; set; }

        public string URL { get; set; }
        public string CameraId { get; set; }

        public LazyLoaded<PlateReader> PlateReader { get; set; }
        public string Username { get; set; }
        public string Password { get; set; }
    }
}
