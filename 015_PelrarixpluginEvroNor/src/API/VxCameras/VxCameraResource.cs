/*
 * REST payload for one reader-to-device record. Only the module sets Helix6Id, taking it from the
 * camera service rather than from storage.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.EvroNor.API.VxCameras
{
    public class VxCameraResource : RestResource
    {
        public int PlateReaderId { get; set; }
        public string EvroNorId { get; set; }
        public string FriendlyName { get; set; }
        public int Helix6Id { get; set; }
    }
}
