/*
 * Accepts a language code only if it is one of en, es, ca, th or zh, compared case-insensitively
 * under the invariant culture.
 */
using System;
using FluentValidation.Validators;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class ValidLanguageValidator : PropertyValidator
    {
        public ValidLanguageValidator() : base("Invalid language") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            try
            {
                // A non-string value throws InvalidCastException here, which the catch turns into
                // false.
                string language = (string) context.PropertyValue;

                // Whole strings are compared, so "EN" and "Zh" pass, while regional forms such as
                // "en-US" or a padded " en" fail.
                if (language.Equals("en", StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (language.Equals("es", StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (language.Equals("ca", StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (language.Equals("th", StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (language.Equals("zh", StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }


                // Any other code, including an empty string, fails.
                return false;

            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
