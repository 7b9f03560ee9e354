using System;
using System.Collections.Generic;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.ImageProcessor.Sanctions.Models
{
    /// <summary>Rows of the sanctions tables that migration 31 creates (nothing else in the plug-in uses them).</summary>
    public class PlateSanction : ModelBase
    {
        public string UserId { get; set; }
        public int PlateId { get; set; }
        public List<int> ImageIds { get; set; }
        public int? SanctionId { get; set; }
        public int? CancellationId { get; set; }
        public DateTime? ExportedOn { get; set; }
        public DateTime CreatedOn { get; set; }
        public string CaseFile { get; set; }
    }

    public class Sanction : ModelBase
    {
        public string ShortDescription { get; set; }
        public int Type { get; set; }
        public int Trigger { get; set; }
        public double PenaltyMoney { get; set; }
        public string Description { get; set; }
        public string Rule { get; set; }
        public string Article { get; set; }
        public string Section { get; set; }
        public string Subsection { get; set; }
        public string BehaviorNumber { get; set; }
        public int PenaltyPoints { get; set; }
        public string LegalText { get; set; }
    }

    public class CameraSanctions : ModelBase
    {
        public int CameraId { get; set; }
        public List<int> SanctionIds { get; set; }
    }
}
