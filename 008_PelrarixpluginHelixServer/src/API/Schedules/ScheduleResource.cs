/*
 * Carries a schedule over the API: a description, an active date range, a global flag, and the ids
 * of its time frames and auth expressions, with Id inherited from RestResource.
 */
using System.Collections.Generic;
using Nancy.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    public class ScheduleResource : RestResource,IDateLimited
    {
        public string Description { get; set; }
        public System.DateTime ActiveFrom { get; set; }
        public System.DateTime ActiveUntil { get; set; }
        public bool Global { get; set; }
        public List<int> TimeFrameIds { get; set; }
        public List<int> AuthExpressionIds { get; set; }
    }
}
