/*
 * Defines TimeFrame, a recurring window of years, months, weekdays, days of the month and minutes
 * of the day. IsInside tests a DateTime against each part, and the date passes only if every check
 * holds, with every bound inclusive.
 */
using Marr.Data;
using System;
using System.Collections.Generic;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public static class TimeFrameExtensions
    {
        /// <summary>
        /// A null frame accepts every date. Start and stop bounds are tested separately, so a
        /// wrapping range such as StartHour 22 and StopHour 6 matches nothing: 23:20 is 1400, above
        /// the stop of 360, and 02:00 is 120, below the start of 1320.
        /// </summary>
        public static bool IsInside(this DateTime date, TimeFrame timeFrame)
        {
            if (timeFrame == null)
            {
                return true;
            }

            if (timeFrame.IgnoreYear == false)
            {
                var year = date.Year;
                if (timeFrame.StartYear > year || timeFrame.StopYear < year)
                {
                    return false;
                }
            }

            // Months holds 1–12 values, compared against DateTime.Month.
            if (timeFrame.Months.Contains(date.Month) == false)
            {
                return false;
            }

            if (timeFrame.DaysOfWeek.Contains(date.DayOfWeek) == false)
            {
                return false;
            }

            // With StartDay 1 and StopDay 7, the 7th passes and the 8th fails.
            var day = date.Day;
            if (timeFrame.StartDay > day || timeFrame.StopDay < day)
            {
                return false;
            }

            // Minutes since midnight, ignoring seconds: 18:59 gives 18*60+59 = 1139, so 18:59:45
            // still passes a stop of 18:59.
            var minute = date.Hour * 60 + date.Minute;
            if (timeFrame.StartHour * 60 + timeFrame.StartMinute > minute || timeFrame.StopHour * 60 + timeFrame.StopMinute < minute)
            {
                return false;
            }

            return true;
        }
    }

    public class TimeFrame : ModelBase
    {
        public string Description { get; set; }
        public bool IgnoreYear { get; set; } // if true, any year will pass
        /// <summary>
        /// StartYear and StopYear are only consulted when IgnoreYear is false.
        /// </summary>
        public int StartYear { get; set; }
        public int StopYear { get; set; }
        public int StartHour { get; set; }
        public int StopHour { get; set; }

        public int StartMinute { get; set; }
        public int StopMinute { get; set; }

        public int StartDay { get; set; }
        public int StopDay { get; set; }
        public List<int> Months { get; set; }
        public List<DayOfWeek> DaysOfWeek { get; set; }
    }
}
