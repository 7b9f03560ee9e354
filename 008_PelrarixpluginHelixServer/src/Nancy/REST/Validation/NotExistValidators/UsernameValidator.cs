/*
 * Passes a username only when the user service reports no user with it, so names already taken are
 * rejected; null fails.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.NotExistValidators
{
    public class UsernameValidator : PropertyValidator
    {
        private readonly IUserService _userService;

        public UsernameValidator(IUserService userService) : base("Username already exists")
        {
            _userService = userService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            // Blocks on the async lookup, and a non-string value fails the cast and throws.
            return !_userService.UsernameExistsAsync((string)context.PropertyValue).GetAwaiter().GetResult();
        }
    }
}
