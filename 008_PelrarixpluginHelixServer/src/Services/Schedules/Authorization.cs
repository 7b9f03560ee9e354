/*
 * Data shapes for a plate authorization: the plate, when it was requested, the time window it
 * covers, the zone ids it applies to, optional schedule id lists per zone, and free-text notes.
 */
#region

using System;
using System.Collections.Generic;
using Pelrarix.Core.Datastore;

#endregion

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
	/// <summary>
	/// Links one zone id to the schedule ids that apply to it inside an Authorization.
	/// </summary>
	public class ZoneSchedulesTag
	{
		public int ZoneId { get; set; }

		public List<int> ScheduleIds { get; set; }
	}

	public class Authorization : ModelBase
	{
		public string Plate { get; set; }
		public DateTime RequestedOn { get; set; }
		public DateTime ActiveFrom { get; set; }
		public DateTime ActiveUntil { get; set; }
		public List<int> ZoneIds { get; set; }
		public List<ZoneSchedulesTag> ZoneSchedules { get; set; }
		public string Description { get; set; }
		public string Comments { get; set; }
	}
}
