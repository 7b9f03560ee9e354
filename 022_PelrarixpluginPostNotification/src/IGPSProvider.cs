/*
 * Gives access to the current GPS position, which may be null.
 */
using System.Device.Location;

namespace Pelrarix.plugin.PostNotification
{
    public interface IGPSProvider
    {
        GeoPosition<GeoCoordinate> Position { get; }
    }
}
