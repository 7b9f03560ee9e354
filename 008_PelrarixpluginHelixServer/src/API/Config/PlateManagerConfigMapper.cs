/*
 * Builds a PlateManagerConfigResource from the Helix configuration service by copying the image
 * path, the save and local-read switches, and the image, plate and Aforo day limits.
 */
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{    
    public static class PlateManagerConfigMapper
    {
        public static PlateManagerConfigResource ToResource(this IHelixConfigService model)
        {
            // A null service maps to a null resource, which PlateManagerConfigModule passes on
            // when its cast fails.
            if (model == null) return null;
            return new PlateManagerConfigResource
            {
                ImagePath = model.ImagePath,
                SavePlateImages = model.SavePlateImages,
                ImageDaysLimit = model.ImageDaysLimit,
                ProcessLocalPlateRead = model.ProcessLocalPlateRead,
                PlateDaysLimit = model.PlateDaysLimit,
                AforoDaysLimit = model.AforoDaysLimit
            };
        }
    }
}
