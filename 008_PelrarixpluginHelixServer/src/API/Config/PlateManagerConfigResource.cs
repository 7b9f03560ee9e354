/*
 * Holds the plate manager settings sent over REST: the image folder, whether plate images are
 * saved, local plate-read processing, and the image, plate and Aforo day limits.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class PlateManagerConfigResource : RestResource
    {
        public string ImagePath { get; set; }
        public bool SavePlateImages { get; set; }
        public int ImageDaysLimit { get; set; }
        public bool ProcessLocalPlateRead { get; set; }
        public int PlateDaysLimit { get; set; }
        public int AforoDaysLimit { get; set; }
    }
}
