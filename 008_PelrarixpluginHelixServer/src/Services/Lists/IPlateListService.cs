/*
 * Declares the list type enum and the plate list contract. The contract covers paging, add,
 * update, delete and existence, plus lookups by id, all lists, list type within a zone, and
 * allowed user.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    /// <summary>
    /// Blacklist is declared first, so it is the default value 0 of ListType.
    /// </summary>
    public enum ListType
    {
        Blacklist,
        Whitelist
    }

    public interface IPlateListService
    {
        Task<PagingSpec<PlateList>> PagedAsync(PagingSpec<PlateList> arg);
        List<PlateList> All();
        Task<PlateList> AddAsync(PlateList model);
        Task DeleteAsync(int id);
        bool Exists(int id);
        List<PlateList> FindByListType(ListType type, int zoneId);
        List<PlateList> FindByAllowedUser(int userId);
        PlateList Get(int id);
        /// <summary>
        /// revision is optional and is null when a caller leaves it out.
        /// </summary>
        Task UpdateAsync(PlateList plateList, string revision = null);
    }
}
