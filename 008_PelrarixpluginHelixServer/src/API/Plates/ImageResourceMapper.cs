/*
 * Converts image records between the Image model and the ImageResource sent over the API, in both
 * directions, as extension methods. Each single-item conversion returns null for null input. The
 * list overload runs the single-item conversion on every element.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.Common.Extensions;
using Pelrarix.plugin.HelixServer.Services.Images;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
    public static class ImageResourceMapper
    {
        public static ImageResource ToResource(this Image model)
        {
            if (model == null) return null;
            // The file path itself is not exposed. HasFile only records whether Path passes
            // IsNotNullOrWhiteSpace.
            return new ImageResource
            {
               CameraId = model.CameraId,
               Id = model.Id,
               Protected = model.Protected,
               Timestamp = model.Timestamp,
               PlateId = model.PlateId,
               PlatePosition = model.PlatePosition,
               HasFile = model.Path.IsNotNullOrWhiteSpace(),
               SHA = model.SHA
            };
        }

        public static Image ToModel(this ImageResource resource)
        {
            if (resource == null) return null;
            // ImageResource has no path to copy, so Path is never set here and HasFile is dropped.
            return new Image
            {
               CameraId = resource.CameraId,
               Id = resource.Id,
               Protected = resource.Protected,
               Timestamp = resource.Timestamp,
               PlateId = resource.PlateId,
               PlatePosition = resource.PlatePosition,
               SHA = resource.SHA
            };
        }

        public static List<ImageResource> ToResource(this List<Image> model)
        {
            // A null element maps to a null entry and keeps its position in the list.
            return model.Select(ToResource).ToList();
        }
    }
}
