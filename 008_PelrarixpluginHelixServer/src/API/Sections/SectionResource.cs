/*
 * Carries a section's name, distance, maximum seconds and entrance and exit camera ids as a REST
 * payload.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Sections
{
    public class SectionResource : RestResource
    {
        public string Name { get; set; }
        public int Distance { get; set; }
        public int MaximumSeconds { get; set; }

        public int EntranceCameraId { get; set; }
        public int ExitCameraId { get; set; }
    }
}
