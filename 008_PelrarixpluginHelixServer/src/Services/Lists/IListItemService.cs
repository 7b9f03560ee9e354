/*
 * List item operations: paging, listing all items or those of one list, add, get and update. Items
 * can be deleted one at a time or by list id, and there are detection updates and expiration
 * renewal by list id.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public interface IListItemService
    {
        Task<PagingSpec<ListItem>> PagedAsync(PagingSpec<ListItem> arg);
        Task<List<ListItem>> AllAsync();
        List<ListItem> FindByListId(int listId);
        Task<ListItem> AddAsync(ListItem model);
        Task<ListItem> GetAsync(int id);
        Task DeleteAsync(int id);
        Task DeleteAllWithListIdAsync(int id);
        Task UpdateAsync(ListItem listItem);
        Task UpdateDetectionAsync(ListItem plateList);
        void UpdateRenewItemsExpirationAsync(int listId);
    }
}
