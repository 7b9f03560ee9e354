/*
 * Manages plate lists, serving every read except paging from an in-memory cache filled with all
 * lists when the service is built. Writes go to the repository, then the stored row is read back
 * and cached, and changes to a list's user set publish an event naming the affected users. A
 * list's Version is replaced on every save, including when its items change, since the
 * ListModifiedEvent handler saves the cached list again. Deleting a list also deletes its items,
 * and deleting a user removes that user from lists.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public class PlateListService : IPlateListService, IHandleAsync<ListModifiedEvent>, IHandleAsync<UserDeletedEvent>
    {

        private readonly IEventAggregator _eventAggregator;
        private readonly IListItemService _listItemService;
        private readonly Logger _logger;
        private readonly IPlateListRepository _plateListRepository;
        /// <summary>
        /// Keyed by list id as a string; holds the same instances that the read methods hand back
        /// to callers.
        /// </summary>
        private readonly ICached<PlateList> _internalCache;

        public PlateListService(IEventAggregator eventAggregator, IPlateListRepository plateListRepository,
                         IListItemService listItemService, ICacheManager cacheManager, Logger logger)
        {
            _plateListRepository = plateListRepository;
            _listItemService = listItemService;
            _eventAggregator = eventAggregator;
            _internalCache = cacheManager.GetCache<PlateList>(typeof(PlateListService));
            _logger = logger;
            // Blocks until all lists are loaded, so the cache is complete before any read.
            _plateListRepository.AllAsync().GetAwaiter().GetResult().ForEach(s => _internalCache.Set(s.Id.ToString(), s));
        }


        public async Task<PlateList> AddAsync(PlateList model)
        {
            // Version and Guid are 32 hex characters, a new GUID with its dashes removed; a Guid
            // supplied by the caller is kept.
            model.Version = Guid.NewGuid().ToString().Replace("-", "");

            if (model.Guid == null)
                model.Guid = Guid.NewGuid().ToString().Replace("-", "");

            var result = await _plateListRepository.InsertAsync(model).ConfigureAwait(false);
            model = result;
            // The row is read back so the cached copy matches what the database holds.
            var newModel = await _plateListRepository.GetAsync(model.Id).ConfigureAwait(false);
            model = newModel;

            _internalCache.Set(model.Id.ToString(), model);

            // Users granted access need their rights recalculated; a list with no users raises no
            // event.
            if (model.UserIds.Count > 0)
            {
                _eventAggregator.PublishEvent(new UsersRightsModifiedEvent(model.UserIds));
            }

            return model;
        }


        public List<PlateList> All()
        {
            return _internalCache.Values.ToList();
        }

        public async Task DeleteAsync(int id)
        {
            // Taken before deleting so the list's users are still known for the rights event.
            PlateList current = _internalCache.Find(id.ToString());
            await _plateListRepository.DeleteAsync(id).ConfigureAwait(false);
            _internalCache.Remove(id.ToString());
            // Deleting the items raises ListModifiedEvent for this id; the list is already out of
            // the cache, so that handler finds nothing and ignores it.
            await _listItemService.DeleteAllWithListIdAsync(id).ConfigureAwait(false);
            _eventAggregator.PublishEvent(new UsersRightsModifiedEvent(current.UserIds));
        }

        public bool Exists(int id)
        {
            return _internalCache.Find(id.ToString()) != null;
        }

        public List<PlateList> FindByAllowedUser(int userId)
        {
            // Being the owner or being listed in UserIds both count as allowed.
            return _internalCache.Values.Where(s => s.OwnerId == userId || s.UserIds.Contains(userId)).ToList();
        }

        public List<PlateList> FindByListType(ListType type, int zoneId)
        {
            return _internalCache.Values.Where(p => p.Type == type && p.ZoneId == zoneId).ToList();
        }

        public PlateList Get(int id)
        {
            PlateList retval = _internalCache.Find(id.ToString());
            if (retval == null)
                throw new ModelNotFoundException(typeof(PlateList), id);

            return retval;
        }

        /// <summary>
        /// Removes the user from each matching list's UserIds on the cached instances and writes
        /// them in one batch; lists the user only owns are written too, with OwnerId unchanged.
        /// </summary>
        public async Task HandleAsync(UserDeletedEvent message)
        {
            var lists = FindByAllowedUser(message.UserId);
            lists.ForEach(l =>
            {
                l.UserIds.Remove(message.UserId);
                _internalCache.Set(l.Id.ToString(), l);
            });
            await _plateListRepository.UpdateManyAsync(lists).ConfigureAwait(false);
        }

        public async Task HandleAsync(ListModifiedEvent message)
        {
            try
            {
                PlateList list = _internalCache.Find(message.ListId.ToString());
                if (list == null)
                    throw new ModelNotFoundException(typeof(PlateList), message.ListId);

                // Saving the cached list again gives it a new Version, so consumers can tell its
                // items changed.
                await UpdateAsync(list).ConfigureAwait(false);
            }
            catch (ModelNotFoundException) { } // The list may no longer exist
            catch (Exception ex)
            {
                _logger.Error(ex, "Error updating list version for listId: " + message.ListId);
            }
        }

        /// <summary>
        /// Paging reads the database directly, not the cache.
        /// </summary>
        public async Task<PagingSpec<PlateList>> PagedAsync(PagingSpec<PlateList> arg)
        {
            return await _plateListRepository.GetPagedAsync(arg).ConfigureAwait(false);
        }


        /// <summary>
        /// Without a revision a new random Version is made; a given revision is stored as is.
        /// </summary>
        public async Task UpdateAsync(PlateList plateList, string revision = null)
        {
            // Update version
            if (revision == null)
                plateList.Version = Guid.NewGuid().ToString().Replace("-", "");
            else
                plateList.Version = revision;

            // Throws ModelNotFoundException for a list that isn't cached, before anything is
            // written.
            PlateList oldList = Get(plateList.Id);
            // Only these columns are written; Guid keeps its stored value.
            await
                _plateListRepository.SetFieldsAsync(plateList,
                                                    p => p.Color,
                                                    p => p.Description,
                                                    p => p.Name,
                                                    p => p.OwnerId,
                                                    p => p.Type,
                                                    p => p.UserIds,
                                                    p => p.Version,
                                                    p => p.ZoneId).ConfigureAwait(false);

            var result = await _plateListRepository.GetAsync(plateList.Id).ConfigureAwait(false);
            plateList = result;
            _internalCache.Set(plateList.Id.ToString(), plateList);

            // Set comparison ignores order and duplicates, so merely reordering the users raises
            // no event.
            if (new HashSet<int>(oldList.UserIds).SetEquals(plateList.UserIds) == false)
            {
                // The event gets old and new users together, e.g. going from {1,2} to {2,3} sends
                // 1, 2, 2, 3, so both removed and added users are recalculated.
                List<int> usersToUpdate = oldList.UserIds;
                usersToUpdate.AddRange(plateList.UserIds);
                _eventAggregator.PublishEvent(new UsersRightsModifiedEvent(usersToUpdate));
            }
        }
    }
}
