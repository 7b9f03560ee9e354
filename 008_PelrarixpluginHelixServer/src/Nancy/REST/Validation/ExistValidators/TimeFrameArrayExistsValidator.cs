/*
 * Checks that every id in a list names a time frame the time frame service can load, treating both
 * a null result and ModelNotFoundException as missing.
 */
using System.Collections.Generic;
using FluentValidation.Validators;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Schedules;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class TimeFrameArrayExistsValidator : PropertyValidator
    {
        private readonly ITimeFrameService _timeFrameService;

        public TimeFrameArrayExistsValidator(ITimeFrameService timeFrameService) : base("Timeframe does not exist")
        {
            _timeFrameService = timeFrameService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<int> id = context.PropertyValue as List<int>;

            // Null or a non-list value fails, while an empty list passes without any lookups.
            if (id == null)
            {
                return false;
            }

            //Empty is valid
            if (id.Count == 0)
            {
                return true;
            }

            foreach (int i in id)
            {
                try
                {
                    // Each id is loaded synchronously by blocking on GetAsync, and the first
                    // missing id, by either sign, returns false and skips the rest.
                    if (_timeFrameService.GetAsync(i).GetAwaiter().GetResult() == null)
                    {
                        return false;
                    }
                }
                catch (ModelNotFoundException)
                {
                    return false;
                }
            }

            return true;
        }

    }
}
