/*
 * Accepts a plate id of 0 as meaning no plate, and any other id only when the plate service
 * reports that it exists; null fails.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class PlateIsNullOrExistsValidator : PropertyValidator
    {
        private readonly IPlateService _plateService;

        public PlateIsNullOrExistsValidator(IPlateService plateService) : base("Plate does not exist")
        {
            _plateService = plateService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            // The value is unboxed as int, so a non-int value throws instead of failing.
            if ((int)context.PropertyValue == 0)
            {
                return true;
            }

            // Blocks on the async existence check.
            return _plateService.ExistsAsync((int)context.PropertyValue).GetAwaiter().GetResult();
        }
    }
}
