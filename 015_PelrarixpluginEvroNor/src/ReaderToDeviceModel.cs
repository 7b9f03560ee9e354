/*
 * Stored link between a plate reader id and a data source id. Its display name and host device id
 * are also filled or corrected at plugin start.
 */
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.EvroNor
{
    public class ReaderToDeviceModel : ModelBase
    {
        public int PlateReaderId { get; set; }
        public string EvroNorId { get; set; }
        public string FriendlyName { get; set; }
        public string DeviceId { get; set; }
    }
}
