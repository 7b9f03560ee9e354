/*
 * Persists Zone records through NoDeleteBasicRepository over the Helix database and adds no
 * behaviour of its own.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Zones
{
	public class ZoneRepository : NoDeleteBasicRepository<Zone>, IZoneRepository
	{
		public ZoneRepository(IHelixDatabase db, IEventAggregator eventAggregator)
			: base(db, eventAggregator)
		{
		}
	}
}
