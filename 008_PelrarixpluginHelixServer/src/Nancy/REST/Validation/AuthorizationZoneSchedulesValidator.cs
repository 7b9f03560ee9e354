/*
 * Checks a list of zone-to-schedule tags: the list must be non-empty, and each tag must name
 * schedules that all belong to its zone, which is looked up through the zone service.
 */
using System.Collections.Generic;
using System.Linq;
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class AuthorizationZoneSchedulesValidator : PropertyValidator
    {
        private readonly IScheduleService _schedule;
        private readonly IZoneService _zoneService;

        public AuthorizationZoneSchedulesValidator(IZoneService zoneService, IScheduleService scheduleService) : base("Invalid zone or schedule")
        {
            _zoneService = zoneService;
            _schedule = scheduleService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<ZoneSchedulesTag> zoneSchedules = context.PropertyValue as List<ZoneSchedulesTag>;

            // A null, empty or wrongly typed value fails, because as yields null for any other
            // type.
            if (zoneSchedules == null || zoneSchedules.Count == 0)
            {
                return false;
            }

            try
            {
                foreach (ZoneSchedulesTag zoneSchedule in zoneSchedules)
                {
                    if (zoneSchedule.ScheduleIds == null || zoneSchedule.ScheduleIds.Count == 0)
                    {
                        return false;
                    }

                    //Check in zone
                    Zone zone = _zoneService.Get(zoneSchedule.ZoneId);

                    // A zone with no schedules can match nothing, so it fails before the subset
                    // test.
                    if (zone.ScheduleIds.Count == 0)
                    {
                        return false;
                    }

                    // Passes only when every requested id is in the zone; Intersect drops
                    // duplicates, so [3,3] against zone [3] compares 1 with 2 and fails.
                    if (zoneSchedule.ScheduleIds.Intersect(zone.ScheduleIds).Count() != zoneSchedule.ScheduleIds.Count())
                    {
                        return false;
                    }
                    
                }


            }
            catch (Core.Datastore.ModelNotFoundException)
            {
                // An unknown zone id fails instead of throwing.
                return false;
            }


            return true;
        }


    }
}
