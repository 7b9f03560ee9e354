/*
 * Reads the object being validated and lets ActiveUntil be absent; when it is present, ActiveFrom
 * must be strictly earlier.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.API;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class OptionalDateLimitedValidator : PropertyValidator
    {
        public OptionalDateLimitedValidator() : base("ActiveFrom must be lower than ActiveUntil") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            IOptionalDateLimited model = context.ParentContext.InstanceToValidate as IOptionalDateLimited;

            // An object that does not implement IOptionalDateLimited fails.
            if (model == null)
            {
                return false;
            }

            //No end date is valid
            if (!model.ActiveUntil.HasValue)
            {
                return true;
            }

            // Equal instants fail, just as a later start does.
            if (model.ActiveFrom >= model.ActiveUntil.Value)
            {
                return false;
            }

            return true;
        }
    }
}
