/*
 * Checks that every id in a list names an existing image, waiting on the image service's async
 * check for each one.
 */
using System.Collections.Generic;
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Images;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class ImageArrayExistsValidator : PropertyValidator
    {
        private readonly IImageService _imageService;

        public ImageArrayExistsValidator(IImageService imageService) : base("Image does not exist")
        {
            _imageService = imageService;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            List<int> id = context.PropertyValue as List<int>;

            // Null or a non-list value fails, while an empty list passes.
            if (id == null)
            {
                return false;
            }

            //Empty is valid
            if (id.Count == 0)
            {
                return true;
            }

            foreach (int i in id)
            {
                // GetAwaiter().GetResult() blocks this thread until each check finishes and
                // rethrows any failure unwrapped; the first false result stops the loop.
                if (!_imageService.ExistsAsync(i).GetAwaiter().GetResult())
                {
                    return false;
                }
            }

            return true;
        }

    }
}
