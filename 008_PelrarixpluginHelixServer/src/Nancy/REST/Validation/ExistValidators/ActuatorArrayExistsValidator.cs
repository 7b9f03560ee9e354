/*
 * Checks that every id in a list names an existing actuator, asking the actuator service once per
 * id.
 */
using System.Collections.Generic;
using FluentValidation.Validators;
using Pelrarix.plugin.Actuators;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class ActuatorArrayExistsValidator : PropertyValidator
    {
        private readonly IActuatorService _actuatorService;

        public ActuatorArrayExistsValidator(IActuatorService actuatorService) : base("Actuator does not exist")
        {
            _actuatorService = actuatorService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<int> id = context.PropertyValue as List<int>;

            // Null or a value that is not a List<int> fails, whereas an empty list passes.
            if (id == null)
            {
                return false;
            }

            //Empty is valid
            if (id.Count == 0)
            {
                return true;
            }

            // Stops at the first missing id, so for [1, 5, 9] with 5 absent, 9 is never queried.
            foreach (int i in id)
            {
                if (!_actuatorService.Exists(i))
                {
                    return false;
                }
            }

            return true;
        }
    }
}
