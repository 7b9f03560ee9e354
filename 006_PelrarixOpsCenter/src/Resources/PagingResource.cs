using System.Collections.Generic;

namespace Pelrarix.OpsCenter.Resources
{
    /// <summary>A page of the server's records, as the HelixServer API answers a list asked for with a page number.</summary>
    public class PagingResource<TResource>
    {
        public int Page { get; set; }
        public int PageSize { get; set; }
        public int TotalRecords { get; set; }
        public List<TResource> Records { get; set; }
    }
}
