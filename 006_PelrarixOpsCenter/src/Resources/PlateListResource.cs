namespace Pelrarix.OpsCenter.Resources
{
    /// <summary>A black or white list (/api/platelist).</summary>
    public class PlateListResource
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public ListType Type { get; set; }
    }
}
