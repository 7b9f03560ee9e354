/*
 * Carries an alert over the REST API, linking a plate and an item to an alert type and to a
 * camera.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Alerts
{
    public class AlertResource : RestResource
    {
        public int PlateId { get; set; }

        public int ItemId { get; set; }

        public AlertType Type { get; set; }

        public string PlateNumber { get; set; }

        public string Description { get; set; }

        public int CameraId { get; set; }
    }
}
