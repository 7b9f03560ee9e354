/*
 * Schedule storage contract over the shared async repository. It adds a lookup, by id, of
 * schedules together with their time frames.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface IScheduleRepository : IBasicRepositoryAsync<Schedule>
    {
        Task<List<Schedule>> FindScheduleWithTimeFrameAsync(int id);
    }
}
