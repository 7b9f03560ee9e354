/*
 * Async schedule operations: add, update, delete, paging, list all, and a lookup by id of
 * schedules with their time frames.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface IScheduleService
    {

        Task DeleteAsync(int id);

        Task<Schedule> UpdateAsync(Schedule schedule);

        Task<Schedule> AddAsync(Schedule model);

        Task<Schedule> GetAsync(int id);

        Task<PagingSpec<Schedule>> PagedAsync(PagingSpec<Schedule> arg);

        Task<List<Schedule>> AllAsync();

        /// <summary>
        /// This GetAsync overload takes a list of ids and returns an IEnumerable of schedules. The
        /// single-id overload returns one Schedule.
        /// </summary>
        Task<IEnumerable<Schedule>> GetAsync(List<int> scheduleIds);

        Task<List<Schedule>> FindScheduleWithTimeFrameAsync(int id);
    }
}
