/*
 * Converts plate lists between the stored PlateList model and PlateListResource in both
 * directions, with a form for whole sequences, turning the color between a System.Drawing Color
 * and its HTML text.
 */
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using Pelrarix.plugin.HelixServer.Services.Lists;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
    public static class PlateListResourceMapper
    {
        public static PlateListResource ToResource(this PlateList model)
        {
            if (model == null)
                return null;

            return new PlateListResource
            {
                Color = ColorTranslator.ToHtml(model.Color),
                Description = model.Description,
                Id = model.Id,
                Name = model.Name,
                Type = model.Type,
                UserIds = model.UserIds,
                OwnerId = model.OwnerId,
                ZoneId = model.ZoneId,
                Version = model.Version,
                Guid = model.Guid,
                RenewItemsExpiration = false
            };
        }

        public static PlateList ToModel(this PlateListResource resource)
        {
            if (resource == null)
                return null;

            return new PlateList
            {
                Color = ColorTranslator.FromHtml(resource.Color),
                Description = resource.Description,
                Id = resource.Id,
                Type = resource.Type,
                Name = resource.Name,
                UserIds = resource.UserIds,
                OwnerId = resource.OwnerId,
                ZoneId = resource.ZoneId,
                Guid = resource.Guid,
                Version = resource.Version
            };
        }

        public static List<PlateListResource> ToResource(this IEnumerable<PlateList> plates)
        {
            // Each element goes through the single-item ToResource, so a null entry becomes a null
            // resource; a null sequence makes Select throw ArgumentNullException.
            return plates.Select(ToResource).ToList();
        }
    }
}
