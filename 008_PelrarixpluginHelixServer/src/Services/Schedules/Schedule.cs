/*
 * Persisted schedule model that refers to its time frames and auth expressions through id lists.
 * LazyLoaded properties supply the related objects, and ActiveFrom and ActiveUntil give the active
 * date range.
 */
using Marr.Data;
using System;
using System.Collections.Generic;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public class Schedule : ModelBase
    {
        public string Description { get; set; }

        public DateTime ActiveFrom { get; set; }
        public DateTime ActiveUntil { get; set; }
        public bool Global { get; set; }

        /// <summary>
        /// ScheduleRepository searches this list to find the schedules that use a time frame.
        /// </summary>
        public List<int> TimeFrameIds { get; set; }

        public LazyLoaded<List<TimeFrame>> TimeFrames { get; set; }

        public List<int> AuthExpressionIds { get; set; }

        public LazyLoaded<List<AuthExpression>> AuthExpressions { get; set; }
    }
}
