namespace Pelrarix.OpsCenter.Resources
{
    /// <summary>A camera of the video-management server with the HelixServer camera of its plate reader (/api/vxcamera).</summary>
    public class VxCameraResource
    {
        public int Id { get; set; }
        public string FriendlyName { get; set; }
        public string EvroNorId { get; set; }
        public int Helix6Id { get; set; }
        public int PlateReaderId { get; set; }
    }
}
