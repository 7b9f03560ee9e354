/*
 * Repository for Schedule records. Beyond the base class it adds one lookup that finds schedules
 * referencing a time frame id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public class ScheduleRepository : BasicRepository<Schedule>, IScheduleRepository
    {
        public ScheduleRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        /// <summary>
        /// Matches on membership in TimeFrameIds. An id that no schedule references gives an empty
        /// list, which lets TimeFrameService delete that frame.
        /// </summary>
        public async Task<List<Schedule>> FindScheduleWithTimeFrameAsync(int id)
        {
            return await Query.Where(s => s.TimeFrameIds.Contains(id)).ToListAsync(30).ConfigureAwait(false);
        }
    }
}
