/*
 * Checks the whole object being validated rather than the property, requiring its ActiveFrom to
 * fall strictly before ActiveUntil.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.API;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class DateLimitedValidator : PropertyValidator
    {
        public DateLimitedValidator() : base("ActiveFrom must be lower than ActiveUntil") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            // An object that does not implement IDateLimited fails, and equal dates fail too.
            IDateLimited model = context.ParentContext.InstanceToValidate as IDateLimited;

            if (model == null)
            {
                return false;
            }

            if (model.ActiveFrom >= model.ActiveUntil)
            {
                return false;
            }

            return true;
        }
    }
}
