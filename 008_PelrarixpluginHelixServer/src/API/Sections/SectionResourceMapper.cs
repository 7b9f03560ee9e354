/*
 * Converts between the Section model and SectionResource by copying Id, Name, Distance,
 * MaximumSeconds and the entrance and exit camera ids one for one. A null argument maps to null in
 * both directions.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Services.Sections;

namespace Pelrarix.plugin.HelixServer.API.Sections
{
    public static class SectionResourceMapper
    {
        public static Section ToModel(this SectionResource resource)
        {
            if (resource == null)
                return null;

            return new Section
            {
                Distance = resource.Distance,
                EntranceCameraId = resource.EntranceCameraId,
                ExitCameraId = resource.ExitCameraId,
                Id = resource.Id,
                MaximumSeconds = resource.MaximumSeconds,
                Name = resource.Name
            };
        }

        public static SectionResource ToResource(this Section model)
        {
            if (model == null)
                return null;

            return new SectionResource
            {
                Distance = model.Distance,
                EntranceCameraId = model.EntranceCameraId,
                ExitCameraId = model.ExitCameraId,
                Id = model.Id,
                MaximumSeconds = model.MaximumSeconds,
                Name = model.Name
            };
        }

        public static List<SectionResource> ToResource(this List<Section> model)
        {
            // Applies the single-item ToResource to each element in order, so null entries stay
            // null. A null list makes Select throw ArgumentNullException.
            return model.Select(ToResource).ToList();
        }
    }
}
