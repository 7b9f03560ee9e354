using Pelrarix.Common.Messaging;
using SyriRen;

namespace Pelrarix.Core.PlateReaders.Events
{
    /// <summary>A plate read by a plate reader, with where it was read when known.</summary>
    public class PlateReadedEvent : IEvent
    {
        public PlateReadedEvent(AlprPlate plate, int plateReaderId)
        {
            Plate = plate;
            PlateReaderId = plateReaderId;
        }

        public PlateReadedEvent(AlprPlate plate, int plateReaderId, double latitude, double longitude)
            : this(plate, plateReaderId)
        {
            Latitude = latitude;
            Longitude = longitude;
        }

        public AlprPlate Plate { get; private set; }
        public int PlateReaderId { get; private set; }
        public double? Latitude { get; private set; }
        public double? Longitude { get; private set; }
    }

    /// <summary>A plate read that is authorized to pass.</summary>
    public class PlateAuthorizedEvent : PlateReadedEvent
    {
        public PlateAuthorizedEvent(AlprPlate plate, int plateReaderId)
            : base(plate, plateReaderId)
        {
        }
    }

    /// <summary>A plate read that is on a blacklist.</summary>
    public class PlateBlacklistEvent : PlateReadedEvent
    {
        public PlateBlacklistEvent(AlprPlate plate, int plateReaderId)
            : base(plate, plateReaderId)
        {
        }
    }
}
