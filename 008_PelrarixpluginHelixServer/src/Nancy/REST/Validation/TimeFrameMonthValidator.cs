/*
 * Passes a list of month numbers when each one lies between 1 and 12.
 */
using System.Collections.Generic;
using System.Linq;
using FluentValidation.Validators;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class TimeFrameMonthValidator : PropertyValidator
    {
        public TimeFrameMonthValidator() : base("Invalid month") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<int> months = context.PropertyValue as List<int>;

            if (months == null)
            {
                return false;
            }

            // An empty list passes, since Any finds nothing; null or a non-list value has already
            // failed above.
            if (months.Any(m => m < 1 || m > 12))
            {
                return false;
            }

            return true;
        }
    }
}
