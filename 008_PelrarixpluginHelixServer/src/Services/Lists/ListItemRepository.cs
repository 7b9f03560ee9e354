/*
 * Stores list items through the shared basic repository and adds two lookups keyed by the owning
 * list's id: one loads the matching rows and one deletes them together.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.plugin.HelixServer.Datastore;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public class ListItemRepository : BasicRepository<ListItem>,IListItemRepository
    {
        public ListItemRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database,eventAggregator)
        {
        }

        public async Task DeleteAllWithListIdAsync(int id)
        {
            // Matching rows are gathered into a list first and then handed to the batch delete in
            // a single call.
            await DeleteManyAsync(Query.Where(l => l.ListId == id).ToList()).ConfigureAwait(false);
        }


        public List<ListItem> FindByListId(int listId)
        {
            return Query.Where(x => x.ListId == listId).ToList();
        }
    }
}
