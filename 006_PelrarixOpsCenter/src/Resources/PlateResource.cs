using System;

namespace Pelrarix.OpsCenter.Resources
{
    /// <summary>A plate read, as the HelixServer API (/api/plate) and its SignalR messages hand it out.</summary>
    public class PlateResource
    {
        public int Id { get; set; }
        public int CameraId { get; set; }
        public string PlateNumber { get; set; }
        public DateTime TakenOn { get; set; }
        public VehicleStatus Status { get; set; }
        public bool IsAlarm { get; set; }
    }
}
