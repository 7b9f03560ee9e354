/*
 * Passes a TimeFrameResource whose StartYear is at most its StopYear.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.API.Schedules;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class TimeFrameYearValidator : PropertyValidator
    {
        public TimeFrameYearValidator() : base("Start year must be lower or equal than final year") {}

        protected override bool IsValid(PropertyValidatorContext context)
        {
            // Reads the object being validated rather than the property, and any other type fails.
            TimeFrameResource model = context.ParentContext.InstanceToValidate as TimeFrameResource;

            if (model == null)
            {
                return false;
            }

            // Equal years pass; only a start greater than the stop fails.
            if (model.StartYear > model.StopYear)
            {
                return false;
            }

            return true;
        }
    }
}
