/*
 * Converts between the Schedule model and ScheduleResource field by field in both directions, plus
 * a list form that the module's get-all route uses.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Services.Schedules;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    public static class ScheduleResourceMapper
    {
        public static ScheduleResource ToResource(this Schedule model)
        {
            // A null model maps to null, so a missing schedule is passed on instead of throwing
            // here.
            if (model == null) return null;
            // TimeFrameIds and AuthExpressionIds are assigned by reference, so the model and the
            // resource share the same list instances.
            return new ScheduleResource
            {
                ActiveFrom = model.ActiveFrom,
                ActiveUntil = model.ActiveUntil,
                Description = model.Description,
                Global = model.Global,
                Id = model.Id,
                TimeFrameIds = model.TimeFrameIds,
                AuthExpressionIds = model.AuthExpressionIds
            };
        }

        public static Schedule ToModel(this ScheduleResource resource)
        {
            if (resource == null) return null;
            return new Schedule
            {
                ActiveFrom = resource.ActiveFrom,
                ActiveUntil = resource.ActiveUntil,
                Description = resource.Description,
                Global = resource.Global,
                Id = resource.Id,
                TimeFrameIds = resource.TimeFrameIds,
                AuthExpressionIds = resource.AuthExpressionIds
            };
        }

        /// <summary>
        /// Each element goes through the single-item ToResource, so a null entry becomes a null
        /// resource, while a null list throws from Select.
        /// </summary>
        public static List<ScheduleResource> ToResource(this List<Schedule> model)
        {
            return model.Select(ToResource).ToList();
        }
    }
}
