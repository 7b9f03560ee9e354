/*
 * Defines the stored plate list model: its name, type, display color, owning zone, owner and the
 * users allowed to see it, plus a version string that changes on every save.
 */
using System.Collections.Generic;
using System.Drawing;
using Newtonsoft.Json;
using Marr.Data;
using Pelrarix.Common.Extensions;
using Newtonsoft.Json.Converters;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public class PlateList : ModelBase
    {
        public PlateList()
        {
        }

        public string Name { get; set; }
        /// <summary>
        /// Serialized to JSON as the enum member name rather than its number.
        /// </summary>
        [JsonConverter(typeof(StringEnumConverter))]
        public ListType Type { get; set; }
        public Color Color { get; set; }
        public string Description { get; set; }
        public int ZoneId { get; set; }
        public LazyLoaded<Zone> Zone { get; set; }
        public List<int> UserIds { get; set; }
        public int OwnerId { get; set; }
        /// <summary>
        /// Random 32-character hex string that the list service replaces whenever the list or one
        /// of its items changes.
        /// </summary>
        public string Version { get; set; }
        /// <summary>
        /// Global ID. Used for connecting other systems.
        /// </summary>
        public string Guid { get; set; }
    }
}
