/*
 * Persists plate lists in the plugin's database through the shared basic repository, adding no
 * queries of its own.
 */
using Marr.Data;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public class PlateListRepository : BasicRepository<PlateList>,IPlateListRepository
    {
        public PlateListRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database,eventAggregator)
        {
        }

    }
}
