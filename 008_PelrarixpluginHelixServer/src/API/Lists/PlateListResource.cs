/*
 * Carries a plate list over REST: its name, list type, HTML color string, description, owner,
 * shared user ids, zone, version and guid.
 */
using System.Collections.Generic;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
    public class PlateListResource : RestResource
    {
        public string Name { get; set; }
        public Services.Lists.ListType Type { get; set; }
        public string Color { get; set; }
        public string Description { get; set; }

        public List<int> UserIds { get; set; }

        public int OwnerId { get; set; }

        public int ZoneId { get; set; }

        public string Version { get; set; }

        public string Guid { get; set; }

        /// <summary>
        /// Request-only: ToModel never copies it, and ToResource always sets it to false.
        /// </summary>
        public bool RenewItemsExpiration { get; set; }
    }
}
