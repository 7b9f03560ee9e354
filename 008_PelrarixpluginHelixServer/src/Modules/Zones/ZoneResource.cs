using System.Collections.Generic;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.Modules.Zones
{
    /// <summary>A zone as the API shows it (/api/zone).</summary>
    public class ZoneResource : RestResource
    {
        public string Name { get; set; }
        public List<int> ScheduleIds { get; set; }
        public int ParentZoneId { get; set; }
        public bool InheritSchedules { get; set; }
        public List<int> UserIds { get; set; }
        public bool SpeedAlarm { get; set; }
        public int SpeedLimit { get; set; }
        public bool ProwlingAlarm { get; set; }
        public bool KamikazeAlarm { get; set; }
        public int ProwlingTimesDetected { get; set; }
        public int ProwlingMinutes { get; set; }
        public string TownCode { get; set; }
    }
}
