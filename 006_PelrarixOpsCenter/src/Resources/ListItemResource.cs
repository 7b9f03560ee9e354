using System;

namespace Pelrarix.OpsCenter.Resources
{
    /// <summary>A plate on a black or white list (/api/listitem).</summary>
    public class ListItemResource
    {
        public int Id { get; set; }
        public int ListId { get; set; }
        public string Plate { get; set; }
        public DateTime ActiveFrom { get; set; }
        public DateTime? ActiveUntil { get; set; }
        public string Comments { get; set; }
        public string Description { get; set; }
        public DateTime? LastDetection { get; set; }
    }
}
