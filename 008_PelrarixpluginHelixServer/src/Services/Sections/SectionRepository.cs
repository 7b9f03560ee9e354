/*
 * Persists Section records through the generic BasicRepository over the Helix database and adds no
 * behaviour of its own.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Sections
{
	public class SectionRepository : BasicRepository<Section>, ISectionRepository
	{
		public SectionRepository(IHelixDatabase database, IEventAggregator eventAggregator) : base(database, eventAggregator)
		{
		}
	}
}
