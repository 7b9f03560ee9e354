/*
 * ListItem storage contract with both sync and async base operations. It adds a sync lookup by
 * list id and an async delete of every item with a given list id.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public interface IListItemRepository : IBasicRepository<ListItem>, IBasicRepositoryAsync<ListItem>
    {
        List<ListItem> FindByListId(int listId);
        Task DeleteAllWithListIdAsync(int id);
    }
}
