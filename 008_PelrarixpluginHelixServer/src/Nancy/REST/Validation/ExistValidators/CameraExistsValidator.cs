/*
 * FluentValidation rule that fails on null and otherwise passes only if the camera service reports
 * the id as existing; a value that is not a boxed int throws at the cast instead of failing.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Cameras;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
	public class CameraExistsValidator : PropertyValidator
	{
		private readonly ICameraService _cameraService;

		public CameraExistsValidator(ICameraService cameraService) : base("Camera does not exist")
		{
			_cameraService = cameraService;
		}

		protected override bool IsValid(PropertyValidatorContext context)
		{
			if (context.PropertyValue == null)
			{
				return false;
			}

			return _cameraService.Exists((int)context.PropertyValue);
		}
	}
}
