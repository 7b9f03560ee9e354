/*
 * Repository for TimeFrame records with no members beyond BasicRepository. TimeFrameService uses
 * it for counting, seeding, lookups and changes.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public class TimeFrameRepository : BasicRepository<TimeFrame>, ITimeFrameRepository
    {
        public TimeFrameRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }
    }
}
