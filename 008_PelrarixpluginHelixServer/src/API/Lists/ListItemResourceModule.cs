/*
 * Exposes plate-list items as a REST resource. The constructor plugs paged, full, single, create,
 * update and delete handlers into the base module, sets the claims that grant each verb, and
 * declares the validation rules. Callers holding the Admin or AdminLists claim act on any item.
 * Other users are limited through the plate list that holds the item: they must own it to write,
 * and own it or be a listed user of it to read. The paged handler builds one filter expression
 * from the caller's allowed lists and JSON-encoded key/value filters. The two event handlers push
 * modified items to SignalR groups named after each item's list.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using FluentValidation;
using LinqKit;
using Nancy.Security;
using NLog;
using Pelrarix.Common;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Serializer;
using Serializer = Pelrarix.Common.Serializer;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.SignalR;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
    /// <summary>
    /// Receives BlacklistEvent and ListItemModifiedEvent messages besides serving HTTP requests, so
    /// the same instance also acts as a message handler.
    /// </summary>
    public class ListItemResourceModule : PelrarixDinamicRestModule<ListItemResource, ListItem>,
        IHandleAsync<BlacklistEvent>, IHandleAsync<ListItemModifiedEvent>
    {
        private readonly Logger _logger;
        private readonly IListItemService _listItemService;
        private readonly IUserService _userService;
        private readonly IPlateListService _plateListService;
        private readonly IResourceExporter _resourceExporter;
        private readonly IHelixConfigService _helixConfigService;

        public ListItemResourceModule(IResourceExporter resourceExporter, Logger logger, IListItemService listItemService, IPlateListService plateListService, IAuditService auditService, PlatelistExistsValidator validPlateListValidator, IUserService userService, IBroadcastSignalRMessage signalRBroadcaster, IHelixConfigService helixConfigService)
            : base(signalRBroadcaster, auditService)
        {
            _logger = logger;
            _listItemService = listItemService;
            _userService = userService;
            _plateListService = plateListService;
            _resourceExporter = resourceExporter;
            _helixConfigService = helixConfigService;

            // These delegate assignments are how the base module routes each REST verb to this
            // class; a verb left unassigned here gets no handler from this class.
            GetResourcePagedAsync = AllListItemsPagedAsync;
            GetResourceAllAsync = AllListItemsAsync;
            GetResourceByIdAsync = GetListItemAsync;
            CreateResourceAsync = CreateListItemAsync;
            UpdateResourceAsync = UpdateListItemAsync;
            DeleteResourceAsync = DeleteListItemAsync;
            GetExport = GetExportFilename;

            // Each verb accepts either claim, so a plain "Lists" holder reaches every handler, and
            // the per-item ownership checks inside the handlers then decide what that user may
            // touch.
            GetClaim.Add("Lists");
            GetClaim.Add("AdminLists");
            CreateClaim.Add("Lists");
            CreateClaim.Add("AdminLists");
            DeleteClaim.Add("Lists");
            DeleteClaim.Add("AdminLists");
            UpdateClaim.Add("Lists");
            UpdateClaim.Add("AdminLists");

            // The shared rules run for both create and update: the list must exist, the plate and
            // description must be non-blank, and ActiveFrom is required.
            SharedValidator.RuleFor(s => s.ListId)
                .SetValidator(validPlateListValidator);
            SharedValidator.RuleFor(s => s.Plate)
                .NotBlank();
            SharedValidator.RuleFor(s => s.Description)
                .NotBlank();
            SharedValidator.RuleFor(s => s.ActiveFrom)
                .NotNull();
            SharedValidator.RuleFor(s => s.Id)
                .SetValidator(new OptionalDateLimitedValidator());

            // On create the detection counters must start empty (HitCount 0, LastDetection null),
            // since they are meant to change only as detections arrive.
            PostValidator.RuleFor(s => s.HitCount)
                .IsZero();
            PostValidator.RuleFor(s => s.LastDetection)
                .Null();
        }

        /// <summary>
        /// A fresh GUID per call gives each export its own CSV path in the exporter's temp folder,
        /// so concurrent exports do not write to the same file.
        /// </summary>
        private string GetExportFilename()
        {
            return Path.Combine(_resourceExporter.GetTempFolder(), $"{Guid.NewGuid().ToString()}.csv");
        }

        /// <summary>
        /// Admin status comes from either the global "Admin" claim or the list-specific
        /// "AdminLists" claim; any other claim set yields false and sends the caller down the
        /// ownership checks.
        /// </summary>
        protected override bool IsUserAdmin(IUserIdentity helix6user)
        {
            var user = (Helix6User) helix6user;
            if (helix6user == null)
            {
                _logger.Error("User is null on admin check");
                throw new BadRequestException();
            }

            if (user.Claims.Contains("Admin"))
            {
                return true;
            }

            if (user.Claims.Contains("AdminLists"))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// With no request context, or for an admin, the item is deleted straight away. Otherwise
        /// the item's list must exist and be owned by the current user. A user who is only a listed
        /// user of the list cannot delete.
        /// </summary>
        private async Task DeleteListItemAsync(int id)
        {
            if (Context == null || IsUserAdmin(Context.CurrentUser))
            {
                await _listItemService.DeleteAsync(id)
                    .ConfigureAwait(false);
                return;
            }
            // The user is reloaded from the user service by the identity's Id, and that stored
            // record's Id is compared with the list owner.
            var user = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id)
                .ConfigureAwait(false);
            var item = await _listItemService.GetAsync(id)
                .ConfigureAwait(false);
            var plateList = _plateListService.Get(item.ListId);
            if (plateList == null || plateList.OwnerId != user.Id)
            {
                throw new ModelDeleteNotAllowedException(typeof (ListItem), id, "List not owned by the user");
            }

            await _listItemService.DeleteAsync(id)
                .ConfigureAwait(false);
        }

        /// <summary>
        /// Any exception, including the not-allowed one, is logged here and then rethrown unchanged
        /// to the caller.
        /// </summary>
        private async Task UpdateListItemAsync(ListItemResource resource)
        {
            try
            {
                // A non-admin passes only if they own the list that currently holds the item.
                if (Context != null && !IsUserAdmin(Context.CurrentUser))
                {
                    var user = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id)
                        .ConfigureAwait(false);
                    var item = await _listItemService.GetAsync(resource.Id)
                        .ConfigureAwait(false);
                    var plateList = _plateListService.Get(item.ListId);
                    if (plateList == null || plateList.OwnerId != user.Id)
                    {
                        throw new ModelUpdateNotAllowedException(typeof (ListItem), resource.Id,
                            "List not owned by the user");
                    }
                    // The non-admin's ListId is overwritten with the stored item's list, so an
                    // update cannot move the item into another list. For example, a request naming
                    // list 9 for an item held in list 4 is saved under list 4.
                    resource.ListId = plateList.Id;
                }
                // The item is read again, even after the ownership branch, to copy its detection
                // counters. The client cannot change HitCount or LastDetection through an update;
                // the stored values always win.
                var existing = await _listItemService.GetAsync(resource.Id)
                    .ConfigureAwait(false);
                resource.HitCount = existing.HitCount;
                resource.LastDetection = existing.LastDetection;

                // TimeInPlateList from the configuration is passed to the mapper alongside the
                // resource when building the model to store.
                await _listItemService.UpdateAsync(ListItemResourceMapper.ToModel(resource, _helixConfigService.TimeInPlateList))
                    .ConfigureAwait(false);
            }
            catch (Exception e)
            {
                _logger.Error(e);
                throw;
            }
        }

        private async Task<int> CreateListItemAsync(ListItemResource resource)
        {
            // A non-admin may only add items to a list they own. The check uses the target ListId
            // from the request, since the item does not exist yet.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id)
                    .ConfigureAwait(false);

                var plateList = _plateListService.Get(resource.ListId);
                if (plateList == null || plateList.OwnerId != user.Id)
                {
                    throw new ModelCreateNotAllowedException(typeof (ListItem),
                        "List not owned by the user");
                }
            }
            var model = ListItemResourceMapper.ToModel(resource, _helixConfigService.TimeInPlateList);
            model = await _listItemService.AddAsync(model)
                .ConfigureAwait(false);

            // The returned Id is the one assigned by the service's AddAsync, not anything sent by
            // the client.
            return model.Id;
        }

        private async Task<ListItemResource> GetListItemAsync(int id)
        {
            // Reading is looser than writing: the owner or any user in the list's UserIds may see
            // the item. Every other case, including a missing user or list, is reported as not
            // found rather than forbidden.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id)
                    .ConfigureAwait(false);
                var item = await _listItemService.GetAsync(id)
                    .ConfigureAwait(false);
                var list = _plateListService.Get(item.ListId);
                if (user == null || list == null || (list.OwnerId != user.Id && !list.UserIds.Contains(user.Id)))
                {
                    throw new ModelNotFoundException(typeof (ListItem), id);
                }
            }
            // The item is fetched a second time here, so a non-admin request loads it twice.
            var lst = await _listItemService.GetAsync(id)
                .ConfigureAwait(false);
            return ListItemResourceMapper.ToResource(lst);
        }

        /// <summary>
        /// For non-admins, the full item set is loaded and then cut down in memory to items whose
        /// ListId is in one of the lists the user is allowed on.
        /// </summary>
        private async Task<List<ListItemResource>> AllListItemsAsync()
        {
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id)
                    .ConfigureAwait(false);
                var listIds = _plateListService.FindByAllowedUser(user.Id).Select(s => s.Id).ToList();
                var listItems = await _listItemService.AllAsync()
                    .ConfigureAwait(false);
                return ListItemResourceMapper.ToResource(listItems.Where(s => listIds.Contains(s.ListId)).ToList());
            }
            var items = await _listItemService.AllAsync()
                .ConfigureAwait(false);
            return ListItemResourceMapper.ToResource(items);
        }

        private async Task<PagingResource<ListItemResource>> AllListItemsPagedAsync(
            PagingResource<ListItemResource> pagingResource)
        {
            // Paging and sorting values are copied unchanged from the request; filtering is added
            // to this spec below.
            var pagingSpec = new PagingSpec<ListItem>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };
            // A non-admin's allowed list ids are set as the base filter. Later filters are added
            // with PredicateOperator.And, so a client-supplied "listIds" filter can only narrow
            // this set, never widen it.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var db = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id)
                    .ConfigureAwait(false);
                var listIds = _plateListService.FindByAllowedUser(db.Id).Select(s => s.Id).ToArray();
                pagingSpec.FilterExpression = x => listIds.Contains(x.ListId);
            }
            // FilterKey and FilterValue are parallel JSON string arrays: key i pairs with value i.
            // For example, keys ["active","plate"] with values ["true","\"ab*\""] give two
            // filters.
            if (pagingResource.FilterKey != null && pagingResource.FilterKey.Length > 0)
            {
                string[] filterKeys = Serializer.Json.Deserialize<List<string>>(pagingResource.FilterKey)
                    .ToArray();
                string[] filterValues = Serializer.Json.Deserialize<List<string>>(pagingResource.FilterValue)
                    .ToArray();

                // When the arrays differ in length, no query runs and an empty page is returned
                // with zero total records. The mapping function passed here just hands back the
                // already-empty spec.
                if (filterKeys.Length != filterValues.Length)
                {
                    pagingSpec.TotalRecords = 0;
                    pagingSpec.Records = new List<ListItem>();
                    return ApplyToPage(x => pagingSpec, pagingSpec, ListItemResourceMapper.ToResource);
                }
                for (int i = 0; i < filterKeys.Length; i++)
                {
                    string key = filterKeys[i];
                    string val = filterValues[i];

                    // A value that fails to parse only drops its own filter: the error is logged
                    // with the key and raw value, and the loop goes on. Keys not named in the
                    // switch are ignored.
                    try
                    {
                        switch (key)
                        {
                            case "listIds":
                                int[] listIds = Serializer.Json.Deserialize<List<int>>(val)
                                    .ToArray();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => listIds.Contains(x.ListId), PredicateOperator.And);
                                break;
                            case "active":
                                // One timestamp is captured so both bounds are tested against the
                                // same instant. "true" keeps items whose ActiveFrom..ActiveUntil
                                // window includes now, and "false" keeps all the rest.
                                DateTime now = DateTime.UtcNow;
                                if (Serializer.Json.Deserialize<bool>(val))
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, 
                                        x => x.ActiveFrom <= now && x.ActiveUntil >= now, PredicateOperator.And);
                                }
                                else
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                        x => !(x.ActiveFrom <= now && x.ActiveUntil >= now), PredicateOperator.And);
                                }
                                break;
                            case "plate":
                                // The plate is upper-cased, then shell-style wildcards are
                                // rewritten: "*" to "%" and "?" to "_". Input without wildcards,
                                // such as "AB12", is left as is and uses Contains. "AB*1" becomes
                                // "AB%1", which differs, so it goes to StrictContains with the
                                // rewritten pattern.
                                string plate = Serializer.Json.Deserialize(val).ToUpper();
                                var newPlate = plate.Replace("*", "%").Replace("?", "_");
                            
                                if (plate.Equals(newPlate, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                        x => x.Plate.Contains(plate), PredicateOperator.And);
                                }
                                else
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                        x => x.Plate.StrictContains(newPlate), PredicateOperator.And);
                                }
                                break;
                            case "located":
                                // "located" splits items by HitCount: true keeps items with at
                                // least one hit, false keeps those never hit.
                                if (Serializer.Json.Deserialize<bool>(val))
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                        x => x.HitCount > 0, PredicateOperator.And);
                                }
                                else
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                        x => x.HitCount == 0, PredicateOperator.And);
                                }
                                break;
                            case "lastDetectionFrom":
                                // Both date bounds are converted to UTC before comparing, and each
                                // is inclusive. Sending both keys ANDs them into a closed range.
                                DateTime dateFrom = Serializer.Json.Deserialize<DateTime>(val).ToUniversalTime();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => x.LastDetection >= dateFrom, PredicateOperator.And);
                                break;
                            case "lastDetectionTo":
                                DateTime dateTo = Serializer.Json.Deserialize<DateTime>(val).ToUniversalTime();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => x.LastDetection <= dateTo, PredicateOperator.And);
                                break;
                            case "description":
                                // Unlike the plate filter, the description text is not upper-cased
                                // and has no wildcard rewriting.
                                string desc = Serializer.Json.Deserialize(val);
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => x.Description.Contains(desc), PredicateOperator.And);
                                break;
                        }
                    }
                    catch (Exception e)
                    {
                        _logger.Error(e, "Error parsing " + key + ", " + val);
                    }
                }
            }
            // The built spec, with whatever filter expression has accumulated, is handed to the
            // service's paged query, and each ListItem in the page is mapped to a resource.
            var resource = await ApplyToPageAsync(_listItemService.PagedAsync, pagingSpec, ListItemResourceMapper.ToResource)
                .ConfigureAwait(false);
            return resource;
        }

        /// <summary>
        /// A blacklist event carries only the item id, so the item is reloaded to learn its list.
        /// Nothing is broadcast if it no longer exists or has ListId 0.
        /// </summary>
        public async Task HandleAsync(BlacklistEvent message)
        {
            var existing = await _listItemService.GetAsync(message.ListItemId)
                .ConfigureAwait(false);
            if (existing != null && existing.ListId != 0)
            {
                // Only clients in that list's group hear the change; an item in list 7 goes to
                // group "list:7".
                string group = $"list:{existing.ListId}";
                await BroadcastResourceChange(ModelAction.Modified, ListItemResourceMapper.ToResource(existing), new List<string> { group })
                    .ConfigureAwait(false);
            }
        }

        /// <summary>
        /// This event already carries the item, so it is broadcast as is, with no reload and no
        /// check for a missing or zero ListId.
        /// </summary>
        public async Task HandleAsync(ListItemModifiedEvent message)
        {
            await BroadcastResourceChange(ModelAction.Modified, ListItemResourceMapper.ToResource(message.Item), new List<string> { $"list:{message.Item.ListId}" })
                .ConfigureAwait(false);
        }
    }
}
