/*
 * Checks that every id in a list names a camera known to the camera service.
 */
using System.Collections.Generic;
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Cameras;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class CameraArrayExistsValidator : PropertyValidator
    {
        private readonly ICameraService _cameraService;

        public CameraArrayExistsValidator(ICameraService cameraService) : base("Camera does not exist")
        {
            _cameraService = cameraService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<int> id = context.PropertyValue as List<int>;

            // Null or a non-list value fails, while an empty list is accepted without any lookup.
            if (id == null)
            {
                return false;
            }

            //Empty is valid
            if (id.Count == 0)
            {
                return true;
            }

            // Each id costs one Exists call, and the first unknown id ends the loop with false, so
            // for [2, 7] with 2 missing, 7 is never checked.
            foreach (int i in id)
            {
                if (!_cameraService.Exists(i))
                {
                    return false;
                }
            }

            return true;
        }

    }
}
