/*
 * Defines the REST shape of a time frame and the extension methods that copy it to and from the
 * service's TimeFrame model. Fields map one to one; the only change is that ToModel drops
 * duplicate weekdays and months, while ToResource copies both lists as they are.
 */
using System.Collections.Generic;
using System;
using System.Linq;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    /// <summary>
    /// Field ranges are enforced by the rules registered in TimeFrameModule, not by this class.
    /// </summary>
    public class TimeFrameResource : RestResource
    {
        public string Description { get; set; }
        public bool IgnoreYear { get; set; }
        public int StartYear { get; set; }
        public int StopYear { get; set; }
        public int StartHour { get; set; }
        public int StopHour { get; set; }
        public int StartMinute { get; set; }
        public int StopMinute { get; set; }
        public int StartDay { get; set; }
        public int StopDay { get; set; }
        public List<DayOfWeek> DaysOfWeek { get; set; }
        public List<int> Months { get; set; }

        public TimeFrameResource() : base()
        {
        }
    }
    public static class TimeFrameResourceMapper
    {
        public static TimeFrameResource ToResource(this Services.Schedules.TimeFrame model)
        {
            // A null model maps to null instead of throwing.
            if (model == null)
                return null;

            // DaysOfWeek and Months are assigned by reference, so the resource shares the model's
            // list instances.
            return new TimeFrameResource { Description = model.Description, DaysOfWeek = model.DaysOfWeek, Id = model.Id, IgnoreYear = model.IgnoreYear, StartYear = model.StartYear, StartDay = model.StartDay, StopYear = model.StopYear, StopDay = model.StopDay, StartHour = model.StartHour, StartMinute = model.StartMinute, StopHour = model.StopHour, StopMinute = model.StopMinute, Months = model.Months };
        }

        public static Services.Schedules.TimeFrame ToModel(this TimeFrameResource resource)
        {
            if (resource == null)
                return null;

            // Distinct keeps the first occurrence of each value in order, e.g. Months [3, 3, 5, 3]
            // becomes [3, 5], so repeated entries in a request are never passed on; both lists are
            // new instances.
            return new Services.Schedules.TimeFrame { Description = resource.Description, DaysOfWeek = resource.DaysOfWeek.Distinct().ToList(), Id = resource.Id, IgnoreYear = resource.IgnoreYear, StartDay = resource.StartDay, StopDay = resource.StopDay, StopMinute = resource.StopMinute, StopHour = resource.StopHour, StartMinute = resource.StartMinute, StartHour = resource.StartHour, StopYear = resource.StopYear, StartYear = resource.StartYear, Months = resource.Months.Distinct().ToList() };
        }

        public static List<TimeFrameResource> ToResource(this List<Services.Schedules.TimeFrame> model)
        {
            // Select with the method group uses the single-item overload, so a null element
            // becomes a null entry at the same index.
            return model.Select(ToResource).ToList();
        }
    }
}
