/*
 * Reads the device's location for outgoing notifications. The constructor starts a high-accuracy
 * watcher. Position returns the latest fix only while the watcher reports Ready; otherwise it logs
 * an error and returns null, which callers must handle.
 */
using System.Device.Location;
using NLog;

namespace Pelrarix.plugin.PostNotification
{
    public class GPSProvider : IGPSProvider
    {
        private GeoCoordinateWatcher myGeoWatcher;
        private readonly Logger _logger;

        public GPSProvider(Logger logger)
        {
            _logger = logger;
            myGeoWatcher = new GeoCoordinateWatcher(GeoPositionAccuracy.High);
            myGeoWatcher.Start();
        }

        public GeoPosition<GeoCoordinate> Position
        {
            get
            {
                if (myGeoWatcher.Status == GeoPositionStatus.Ready)
                {
                    return myGeoWatcher.Position;
                }
                _logger.Error("GPSProvider with status {0}, no position available", myGeoWatcher.Status);
                return null;
            }
        }
    }
}
