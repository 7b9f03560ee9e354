/*
 * Passes a list of claim strings only when each one appears in Claims.AllClaims.
 */
using System.Collections.Generic;
using System.Linq;
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class ClaimsArrayValidator : PropertyValidator
    {
        public ClaimsArrayValidator() : base("Invalid claim") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<string> claims = context.PropertyValue as List<string>;

            if (claims == null)
            {
                return false;
            }

            // An empty list passes, since Any finds no offending claim; null or a non-list value
            // has already failed above.
            if (claims.Any(claim => !Claims.AllClaims.Contains(claim)))
            {
                return false;
            }

            return true;
        }

    }
}
