/*
 * Async TimeFrame operations: add, get by id, update, delete, paging and list all.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface ITimeFrameService
    {

        Task<TimeFrame> AddAsync(TimeFrame model);
        Task<TimeFrame> GetAsync(int id);

        Task<PagingSpec<TimeFrame>> PagedAsync(PagingSpec<TimeFrame> pagingSpec);
        Task<List<TimeFrame>> AllAsync();

        Task DeleteAsync(int id);

        Task<TimeFrame> UpdateAsync(TimeFrame timeFrame);
    }
}
