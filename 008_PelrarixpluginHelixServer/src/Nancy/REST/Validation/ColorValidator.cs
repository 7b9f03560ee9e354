/*
 * Accepts a string that ColorTranslator.FromHtml can parse, such as "#FF0000" or a named color.
 */
using System;
using System.Drawing;
using FluentValidation.Validators;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class ColorValidator : PropertyValidator
    {
        public ColorValidator() : base("Invalid color") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            try
            {
                // Non-string values and unparsable text throw and are caught as invalid; an empty
                // string yields Color.Empty, which also fails.
                Color color = ColorTranslator.FromHtml((string) context.PropertyValue);

                return !color.IsEmpty;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
