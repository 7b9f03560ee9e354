/*
 * Passes a string that compiles as a .NET regular expression with IgnoreCase.
 */
using System;
using System.Text.RegularExpressions;
using FluentValidation.Validators;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class ValidRegex : PropertyValidator
    {
        public ValidRegex() : base("Invalid regular expression") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context == null)
            {
                return false;
            }

            try
            {
                // A non-string value becomes null through as and fails the same way null does.
                string regex = context.PropertyValue as string;

                if (regex == null)
                {
                    return false;
                }

                // Only construction matters; the Regex constructor throws ArgumentException on a
                // bad pattern such as "(", which is caught as invalid.
                new Regex(regex, RegexOptions.IgnoreCase);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
