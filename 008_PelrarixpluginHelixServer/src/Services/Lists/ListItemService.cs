/*
 * Keeps list items in the database and in a per-list cache; when list encryption is configured,
 * plates are stored encrypted with a password while callers only see plaintext. Writes encrypt a
 * copy for the repository and cache the plaintext model; reads return decrypted cached instances
 * reached through FindByListId, which loads and decrypts a whole list on first use. Plate length
 * separates the two forms: under 20 characters counts as plaintext, longer as Base64 ciphertext. A
 * config-saved event re-encrypts or decrypts the stored rows and clears the cache, and item writes
 * publish events other services react to.
 */
using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Common.Cache;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Encryption;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{

    public class ListItemService : IListItemService, IHandle<HelixConfigSavedEvent>
    {

        private readonly Logger _logger;
        private readonly IListItemRepository _listItemRepository;
        private readonly IHelixConfigService _configService;
        /// <summary>
        /// Keyed by list id as a string; each entry holds that list's items with plaintext plates.
        /// </summary>
        private readonly ICached<List<ListItem>> _cache;
        /// <summary>
        /// Null means encryption is off; every encrypt and decrypt path checks it.
        /// </summary>
        private string _password;
        /// <summary>
        /// Guards read-modify-write of cache entries so concurrent changes to one list don't
        /// overwrite each other.
        /// </summary>
        private object locker = new object();
        private readonly IEventAggregator _eventAggregator;

        public ListItemService(ICacheManager cacheManager, IEventAggregator eventAggregator, IListItemRepository listItemRepository, IHelixConfigService configService, Logger logger)
        {
            _listItemRepository = listItemRepository;
            _configService = configService;
            _eventAggregator = eventAggregator;
            _cache = cacheManager.GetCache<List<ListItem>>(typeof(ListItemService));

            // Without encryption the password stays null, so later reads and writes pass plates
            // through unchanged.
            if (_configService.EncryptLists)
            {
                _password = _configService.EncryptPassword;
            }
            _logger = logger;
        }

        #region Private Methods

        /// <summary>
        /// Returns the cached decrypted instance with the same Id rather than decrypting the given
        /// one, loading the whole list on a cache miss; null if that list has no item with this Id.
        /// </summary>
        private ListItem DecryptFromCache(ListItem item)
        {
            return FindByListId(item.ListId).Where(s => s.Id == item.Id).SingleOrDefault();
        }

        private ListItem DecryptItem(ListItem item)
        {
            return DecryptItem(item, _password);
        }

        /// <summary>
        /// Decrypts in place and returns the same instance; a plate that is not valid Base64 or
        /// fails to decrypt is left unchanged, so plaintext rows pass straight through.
        /// </summary>
        private static ListItem DecryptItem(ListItem item, string password)
        {
            if (password != null)
            {
                try
                {
                    byte[] encryptedBytes = Convert.FromBase64String(item.Plate);
                    encryptedBytes = AESThenHMAC.SimpleDecryptWithPassword(encryptedBytes, password);

                    item.Plate = Encoding.UTF8.GetString(encryptedBytes);
                }
                catch (Exception) { }
            }

            return item;
        }

        /// <summary>
        /// Encrypts a copy so the caller's model keeps its plaintext plate; plates of 20 or more
        /// characters are taken as already encrypted and copied as is, and with no password the
        /// same instance is returned.
        /// </summary>
        private ListItem EncryptItem(ListItem item)
        {
            if (_password != null)
            {
                ListItem newItem = new ListItem
                {
                    ActiveFrom = item.ActiveFrom,
                    ActiveUntil = item.ActiveUntil,
                    Comments = item.Comments,
                    Description = item.Description,
                    HitCount = item.HitCount,
                    Id = item.Id,
                    LastDetection = item.LastDetection,
                    ListId = item.ListId,
                    Plate = item.Plate,
                };

                if (item.Plate.Length < 20)
                {
                    byte[] plateBytes = Encoding.UTF8.GetBytes(item.Plate);
                    plateBytes = AESThenHMAC.SimpleEncryptWithPassword(plateBytes, _password);
                    newItem.Plate = Convert.ToBase64String(plateBytes);
                }

                return newItem;
            }

            return item;
        }

        /// <summary>
        /// Update the item in the cache
        /// </summary>
        /// <param name="item">The item to update</param>
        private void UpdateItemInCache(ListItem item)
        {
            if (item == null)
                return;

            lock (locker)
            {
                // Only a list already in the cache is patched; a missing entry is left for
                // FindByListId to load from the database later.
                var items = _cache.Find(item.ListId.ToString());

                if (items == null)
                    return;

                // Removing by Id before adding keeps one entry per item; the updated item moves to
                // the end of the list.
                items.RemoveAll(s => s.Id == item.Id);
                items.Add(item);
                _cache.Set(item.ListId.ToString(), items);
            }
        }

        /// <summary>
        /// Delete the model from the cache
        /// </summary>
        /// <param name="listId">The id of the list</param>
        /// <param name="itemId">The id of the item</param>
        private void DeleteItemFromCache(int listId, int itemId)
        {
            lock (locker)
            {
                var items = _cache.Find(listId.ToString());

                if (items == null)
                    return;

                items.RemoveAll(s => s.Id == itemId);
                _cache.Set(listId.ToString(), items);
            }
        }

        #endregion Private Methods

        #region IListItemService Members

        public async Task<ListItem> AddAsync(ListItem model)
        {
            // Only non-blank plates of at most 20 characters are normalized; longer ones are taken
            // as ciphertext and kept as is.
            if (model.Plate.IsNotNullOrWhiteSpace() && model.Plate.Length <= 20)
            {
                var upperPlate = model.Plate.ToUpperInvariant();
                // Uppercases and strips spaces, e.g. "ab 12 cd" becomes "AB12CD".
                model.Plate = System.Text.RegularExpressions.Regex.Replace(upperPlate, " |", "");
            }
            ListItem encryptModel = EncryptItem(model);
            var result = await _listItemRepository.InsertAsync(encryptModel).ConfigureAwait(false);
            // The repository got the encrypted copy, so its generated Id is copied back onto the
            // plaintext model before that model is cached and returned.
            model.Id = result.Id;

            UpdateItemInCache(model);
            // ListModifiedEvent lets the plate list service renew the list's version.
            _eventAggregator.PublishEvent(new ListModifiedEvent(model.ListId));
            _eventAggregator.PublishEvent(new ListItemModifiedEvent(model));

            return model;
        }


        public async Task<List<ListItem>> AllAsync()
        {
            var items = await _listItemRepository.AllAsync().ConfigureAwait(false);
            // Each row is swapped for its decrypted cached instance, which loads every list it
            // touches into the cache.
            return items.Select(DecryptFromCache).ToList();
        }


        public async Task<PagingSpec<ListItem>> PagedAsync(PagingSpec<ListItem> arg)
        {
            var spec = await _listItemRepository.GetPagedAsync(arg).ConfigureAwait(false);

            // Without encryption the database can filter and sort plates directly, so its page is
            // returned as is.
            if (_password == null)
                return spec;

            if (arg.FilterExpression == null)
                arg.FilterExpression = s => true;

            // With encryption the stored plates are ciphertext, so filtering, counting, sorting
            // and paging are redone in memory over all decrypted items, and the database page only
            // serves as the result container.
            var items = await _listItemRepository.AllAsync().ConfigureAwait(false);
            var all = items.AsParallel().Select(DecryptFromCache).Where(arg.FilterExpression.Compile());
            spec.TotalRecords = all.Count();

            if (arg.ToSortDirection() == Marr.Data.QGen.SortDirection.Asc)
                spec.Records = all.OrderBy(arg.OrderByClause().Compile()).Skip(arg.PagingOffset()).Take(arg.PageSize).ToList();
            else
                spec.Records = all.OrderByDescending(arg.OrderByClause().Compile()).Skip(arg.PagingOffset()).Take(arg.PageSize).ToList();

            return spec;
        }

        public async Task UpdateAsync(ListItem model)
        {
            if (model.Plate.IsNotNullOrWhiteSpace() && model.Plate.Length <= 20)
            {
                var upperPlate = model.Plate.ToUpperInvariant();
                model.Plate = System.Text.RegularExpressions.Regex.Replace(upperPlate, " |", "");
            }
            DecryptFromCache(model);
            // As in AddAsync, the database gets an encrypted copy while the cache keeps the
            // plaintext model.
            ListItem encryptModel = EncryptItem(model);
            await _listItemRepository.UpdateAsync(encryptModel).ConfigureAwait(false);
            UpdateItemInCache(model);
            _eventAggregator.PublishEvent(new ListModifiedEvent(model.ListId));
            _eventAggregator.PublishEvent(new ListItemModifiedEvent(model));
        }

        #endregion

        public async Task DeleteAllWithListIdAsync(int id)
        {
            await _listItemRepository.DeleteAllWithListIdAsync(id).ConfigureAwait(false);
            // Dropping the whole entry makes the next FindByListId reload the list, now empty.
            _cache.Remove(id.ToString());
            _eventAggregator.PublishEvent(new ListModifiedEvent(id));
        }


        /// <summary>
        /// Brings every stored plate into line with the saved encryption setting; a failure is
        /// logged rather than rethrown, and the cache is then not cleared.
        /// </summary>
        public void Handle(HelixConfigSavedEvent message)
        {
            if (_configService.EncryptLists)
            {
                // The previous password is kept to decrypt rows written under it before the new
                // one takes effect.
                var oldPassword = _password;
                _password = _configService.EncryptPassword;
                try
                {
                    _listItemRepository.All().AsParallel().ForAll(listItem =>
                    {
                        // On a password change, ciphertext rows (20 or more characters) are first
                        // decrypted in place with the old password; with no old password this
                        // leaves them unchanged.
                        if (oldPassword != _password && listItem.Plate.Length >= 20)
                        {
                            DecryptItem(listItem, oldPassword);
                        }
                        // Any plate now under 20 characters is encrypted with the new password and
                        // written back; rows already encrypted under an unchanged password are
                        // skipped.
                        if (listItem.Plate.Length < 20)
                        {
                            var itemEncrypted = EncryptItem(listItem);
                            _listItemRepository.Update(itemEncrypted);
                        }
                    });
                    // Cached items reflect the previous key state, so the cache is emptied to
                    // force a reload.
                    _cache.Clear();
                }
                catch (Exception ex)
                {
                    _logger.Error(ex, "Error changing encrypt state to the lists");
                }
            }
            else
            {
                // The configured password is set so DecryptItem can read the stored ciphertext,
                // then set to null at the end to turn encryption off.
                _password = _configService.EncryptPassword;
                try
                {
                    _listItemRepository.All().AsParallel().ForAll(listItem =>
                    {
                        // Only plates longer than 20 characters are treated as ciphertext here.
                        if (listItem.Plate.Length > 20)
                        {
                            var itemDecrypted = DecryptItem(listItem);
                            _listItemRepository.Update(itemDecrypted);
                        }
                    });
                    _cache.Clear();
                }
                catch (Exception ex)
                {
                    _logger.Error(ex, "Error changing encrypt state to the lists");
                }

                _password = null;
            }
        }

        public List<ListItem> FindByListId(int listId)
        {
            var items = new List<ListItem>();

            lock (locker)
            {
                if (_password != null)
                {
                    // On a cache miss the list's rows are loaded and decrypted in parallel.
                    items = _cache.Get(listId.ToString(), () => this._listItemRepository.FindByListId(listId).AsParallel().Select(DecryptItem).ToList());
                }
                else
                {
                    items = _cache.Get(listId.ToString(), () => this._listItemRepository.FindByListId(listId).ToList());
                }
                // Returns a new list so callers can add or remove entries without changing the
                // cached one, though the items are the same instances.
                items = new List<ListItem>(items);
            }

            return items;
        }

        public async Task UpdateDetectionAsync(ListItem model)
        {
            // Only the detection columns are written, so the model's plaintext plate does not
            // reach the database.
            await _listItemRepository.SetFieldsAsync(model, x => x.LastDetection, x => x.HitCount).ConfigureAwait(false);
            var items = _cache.Find(model.ListId.ToString());

            // The cached item is patched in place only when its list is already cached.
            if (items != null)
            {
                var existing = items.Find(x => x.Id == model.Id);

                if (existing != null)
                {
                    existing.LastDetection = model.LastDetection;
                    existing.HitCount = model.HitCount;
                }
            }
        }

        public async Task<ListItem> GetAsync(int id)
        {
            ListItem item = await _listItemRepository.GetAsync(id).ConfigureAwait(false);
            // The returned item is the decrypted cached instance, or null when the list's cache
            // lacks that Id.
            return DecryptFromCache(item);
        }

        public async Task DeleteAsync(int id)
        {
            // The row is read before deleting so its list id is known for the cache and the event.
            ListItem existing = await _listItemRepository.GetAsync(id).ConfigureAwait(false);
            ListItem model = existing;
            await _listItemRepository.DeleteAsync(id).ConfigureAwait(false);
            DeleteItemFromCache(model.ListId, id);
            _eventAggregator.PublishEvent(new ListModifiedEvent(model.ListId));
        }

        /// <summary>
        /// Moves ActiveUntil of each item in the list that expires within a year to exactly one
        /// year from now, e.g. an item ending next month moves to a year from today, while one
        /// ending in two years is untouched; each write blocks until done.
        /// </summary>
        public void UpdateRenewItemsExpirationAsync(int listId)
        {
            var items = FindByListId(listId);
            var limitDate = DateTime.UtcNow.AddYears(1);

            items.ForEach(s =>
            {
                if (s.ActiveUntil < limitDate)
                {
                    // FindByListId copies the list but not the items, so this also changes the
                    // cached instance; only the ActiveUntil column is written.
                    s.ActiveUntil = limitDate;
                    UpdateItemInCache(s);
                    _listItemRepository.SetFieldsAsync(s, x => x.ActiveUntil).GetAwaiter().GetResult();
                }
            });
        }
    }
}
