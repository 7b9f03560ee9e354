/*
 * Passes when the property is null or when its integer id loads through the user service, using
 * ModelNotFoundException as the sign of a missing user.
 */
using FluentValidation.Validators;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class UserExistsValidator : PropertyValidator
    {
        private readonly IUserService _userService;

        public UserExistsValidator(IUserService userService) : base("User does not exist")
        {
            _userService = userService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {

            // A null id is accepted, so the user field may be left out.
            if (context.PropertyValue == null)
            {
                return true;
            }

            try
            {
                // The loaded user is discarded; only whether the call throws matters.
                _userService.GetAsync((int) context.PropertyValue).GetAwaiter().GetResult();

                return true;
            }
            catch (ModelNotFoundException)
            {
                return false;
            }
        }

    }
}
