/*
 * Describes a camera record: its name, type, address and hardware details, the zone it belongs to,
 * optional coordinates, report settings, expected vehicle direction and grace hours.
 */
using Marr.Data;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Cameras
{
    public class Camera : NoDeleteModelBase
    {
        public string Name { get; set; }

        public int PlateReaderId { get; set; }

        public CameraType Type { get; set; }
        public string Address { get; set; }
        public int ZoneId { get; set; }

        /// <summary>
        /// Zone is a Marr.Data LazyLoaded wrapper, so the related zone is fetched only when its
        /// value is read; ZoneId carries the key.
        /// </summary>
        public LazyLoaded<Zone> Zone { get; set; }

        public double? Latitude { get; set; }
        public double? Longitude { get; set; }
        public ReportType ReportType { get; set; }
        public string CapturerId { get; set; }

        public Plates.VehicleDirection ExpectedDirection { get; set; }


        public int GraceHours { get; set; }

        public string SerialNumber { get; set; }
        public string Brand { get; set; }
        public string Model { get; set; }
        public string Remarks { get; set; }

        public int RoiId { get; set; }


        public string OverlayInfo { get; set; }
    }
}
