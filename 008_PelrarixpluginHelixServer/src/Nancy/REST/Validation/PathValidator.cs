/*
 * Passes a value whose string form satisfies the IsPathValid extension; null fails.
 */
using FluentValidation.Validators;
using Pelrarix.Common.Extensions;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class PathValidator : PropertyValidator
    {
        public PathValidator() : base("Invalid path") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            // Any non-null value is checked through ToString, not only strings.
            return context.PropertyValue.ToString().IsPathValid();
        }
    }
}
