/*
 * Reads the whole TimeFrameResource being validated and passes when StartDay is at most StopDay.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.API.Schedules;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class TimeFrameDayValidator : PropertyValidator
    {
        public TimeFrameDayValidator() : base("Start day must be lower or equal than final day") {}

        protected override bool IsValid(PropertyValidatorContext context)
        {
            // Any other object type fails.
            TimeFrameResource model = context.ParentContext.InstanceToValidate as TimeFrameResource;

            if (model == null)
            {
                return false;
            }

            // Equal days pass, so 5 to 5 is accepted, while 6 to 5 fails.
            if (model.StartDay > model.StopDay)
            {
                return false;
            }

            return true;
        }
    }
}
