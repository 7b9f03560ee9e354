/*
 * Accepts any value whose ToString parses as a System.Net.Mail.MailAddress; null fails.
 */
using System.Net.Mail;
using FluentValidation.Validators;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class EmailValidator : PropertyValidator
    {
        public EmailValidator() : base("Invalid email") { }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            try
            {
                // Only whether the constructor throws matters, and any exception, not only a
                // format error, counts as invalid.
                new MailAddress(context.PropertyValue.ToString());
                return true;
            }
            catch
            {
                return false;
            }
        }

    }
}
