/*
 * Checks an image resource against its plate. An image with no plate passes, and a reader camera
 * cannot add an image to a plate that already has an OCR image. Otherwise the image's camera and
 * the plate's camera must share a PlateReaderId.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.API.Plates;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class PlateReaderIdMatchValidator : PropertyValidator
    {
        private readonly ICameraService _cameraService;
        private readonly IPlateService _plateService;

        public PlateReaderIdMatchValidator(ICameraService cameraService, IPlateService plateService) : base("PlateReaderId doesn't match or Plate already has OcrImage")
        {
            _cameraService = cameraService;
            _plateService = plateService;
        }


        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            // The value is cast directly, so anything other than an ImageResource throws.
            ImageResource imageResource = (ImageResource)context.PropertyValue;


            //Check if there is plate
            if (imageResource.PlateId == 0)
            {
                return true;
            }

            //Check if they are from the same camera
            Services.Plates.Plate plate = _plateService.GetAsync(imageResource.PlateId).GetAwaiter().GetResult();

            // Loads the image's camera; a reader camera fails whenever the plate's OcrImageId is
            // above 0, before any id comparison.
            Camera ocrImageCamera = _cameraService.Get(imageResource.CameraId);

            //If camera is from ANPR and plate has imageOCR
            if (ocrImageCamera.Type == CameraType.Reader && plate.OcrImageId > 0)
            {
                return false;
            }


            // Compares through the plate's own camera, so if both cameras have PlateReaderId 4 the
            // check passes, while 4 against 5 fails.
            return _cameraService.Get(plate.CameraId).PlateReaderId == ocrImageCamera.PlateReaderId;
        }
    }
}
