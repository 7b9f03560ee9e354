/*
 * Passes an integer camera id only when the camera service returns a camera of type Reader.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Cameras;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class OcrCameraExistsValidator : PropertyValidator
    {
        private readonly ICameraService _cameraService;

        public OcrCameraExistsValidator(ICameraService cameraService) : base("Camera is not a reader")
        {
            _cameraService = cameraService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            // The value is unboxed as int, so any other type throws; null has already failed
            // above.
            return _cameraService.Get((int) context.PropertyValue).Type == CameraType.Reader;
        }

    }
}
