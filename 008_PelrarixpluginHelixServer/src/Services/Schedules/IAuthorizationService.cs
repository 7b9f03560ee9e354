/*
 * Async authorization operations: get, list all, add, update, delete and paging, plus a lookup by
 * plate number, date and id.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface IAuthorizationService
    {
        Task<Authorization> GetAsync(int id);
        Task<List<Authorization>> AllAsync();
        Task<Authorization> AddAsync(Authorization model);
        Task<Authorization> UpdateAsync(Authorization model);
        Task DeleteAsync(int id);

        Task<PagingSpec<Authorization>> PagedAsync(PagingSpec<Authorization> pagingSpec);

        /// <summary>
        /// The repository lookup with the same shape names its last parameter zoneId, while here it
        /// is named id.
        /// </summary>
        Task<List<Authorization>> FindAuthorizationAsync(string plateNumber, DateTime takenOn, int id);
    }
}
