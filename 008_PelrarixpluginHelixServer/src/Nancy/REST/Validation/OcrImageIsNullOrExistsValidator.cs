/*
 * Accepts an image id of 0 as meaning no image, and any other id only when the image service
 * reports that it exists.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Images;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class OcrImageIsNullOrExistsValidator : PropertyValidator
    {
        private readonly IImageService _imageService;

        public OcrImageIsNullOrExistsValidator(IImageService imageService) : base("OcrImage doesn't exists")
        {
            _imageService = imageService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            // Null fails here, so a missing value is not treated the same as 0.
            if (context.PropertyValue == null)
            {
                return false;
            }

            int imageId = (int)context.PropertyValue;

            if (imageId == 0)
            {
                return true;
            }

            // Blocks on the async existence check.
            return _imageService.ExistsAsync(imageId).GetAwaiter().GetResult();
        }
    }
}
