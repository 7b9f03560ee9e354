/*
 * FluentValidation rule that passes only if the property is a List<int> and every id in it loads a
 * user from the user service.
 */
using System.Collections.Generic;
using FluentValidation.Validators;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class UserArrayExistsValidator : PropertyValidator
    {
        private readonly IUserService _userService;

        public UserArrayExistsValidator(IUserService userService) : base("User does not exist")
        {
            _userService = userService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            // A null property, or a collection of any other type, fails; an empty list passes
            // without any lookups.
            var idList = context.PropertyValue as List<int>;

            if (idList == null)
            {
                return false;
            }

            if (idList.Count == 0)
            {
                return true;
            }

            // Stops at the first id that returns null or throws ModelNotFoundException; any other
            // exception is not caught and escapes from validation.
            foreach (var id in idList)
            {
                try
                {
                    if (_userService.GetAsync(id).GetAwaiter().GetResult() == null)
                    {
                        return false;
                    }
                }
                catch (ModelNotFoundException)
                {
                    return false;
                }
            }

            return true;
        }
    }
}
