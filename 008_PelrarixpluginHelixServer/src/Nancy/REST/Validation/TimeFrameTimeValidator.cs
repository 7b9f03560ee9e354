/*
 * Passes a TimeFrameResource whose start time is not after its stop time, comparing hours first
 * and minutes only when the hours tie.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.API.Schedules;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class TimeFrameTimeValidator : PropertyValidator
    {
        public TimeFrameTimeValidator() : base("Start time must be lower or equal than final time") {}

        protected override bool IsValid(PropertyValidatorContext context)
        {
            TimeFrameResource model = context.ParentContext.InstanceToValidate as TimeFrameResource;

            if (model == null)
            {
                return false;
            }

            if (model.StartHour > model.StopHour)
            {
                return false;
            }

            // Minutes matter only within the same hour: 10:30 to 10:15 fails, 09:50 to 10:05
            // passes, and 10:15 to 10:15 passes.
            if (model.StartHour == model.StopHour && model.StartMinute > model.StopMinute)
            {
                return false;
            }


            return true;
        }
    }
}
