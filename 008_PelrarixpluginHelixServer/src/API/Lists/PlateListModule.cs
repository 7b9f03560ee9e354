/*
 * Provides REST create, read, update, delete and paging for plate lists, with per-user access
 * rules added around each operation. The constructor hands each handler to the base module, lists
 * the claims each operation accepts and sets the validation rules. Users holding Admin or
 * AdminLists reach every list. Other users can change only the lists they own, and can read lists
 * they own or lists that name them in UserIds. The ownership checks are skipped when Context is
 * null.
 */
using Nancy;
using Nancy.Security;
using NLog;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
    public class PlateListModule : PelrarixRestModule<PlateListResource>
    {
        private readonly Logger _logger;
        private readonly IPlateListService _plateListService;
        private readonly IListItemService _listItemService;
        private readonly IUserService _userService;

        public PlateListModule(Logger logger, IAuditService auditService, IPlateListService plateListService,
            IListItemService listItemService,  IUserService userService,
            UserArrayExistsValidator userValidator, ZoneExistsValidator zoneValidator) : base(auditService)
        {
            _logger = logger;
            _plateListService = plateListService;
            _listItemService = listItemService;
            _userService = userService;
            // Hands each handler below to the base module, covering paged and full listing, single
            // get, create, update and delete.
            GetResourcePagedAsync = AllPlateListsPagedAsync;
            GetResourceAll = AllPlateLists;
            GetResourceById = GetPlateList;
            CreateResourceAsync = CretePlateListAsync;
            UpdateResourceAsync = UpdatePlateListAsync;
            DeleteResourceAsync = DeletePlateListAsync;

            // Reads also accept the Zones claim; create, update and delete accept only Lists or
            // AdminLists.
            GetClaim.Add("Lists");
            GetClaim.Add("AdminLists");
            GetClaim.Add("Zones");
            CreateClaim.Add("Lists");
            CreateClaim.Add("AdminLists");
            DeleteClaim.Add("Lists");
            DeleteClaim.Add("AdminLists");
            UpdateClaim.Add("Lists");
            UpdateClaim.Add("AdminLists");

            // Name must not be blank, Color must pass ColorValidator before ToModel parses it with
            // ColorTranslator.FromHtml, and user ids and zone id go through the injected existence
            // validators.
            SharedValidator.RuleFor(s => s.Name).NotBlank();
            SharedValidator.RuleFor(s => s.Color).SetValidator(new ColorValidator());
            SharedValidator.RuleFor(s => s.UserIds).SetValidator(userValidator);
            SharedValidator.RuleFor(s => s.ZoneId).SetValidator(zoneValidator);
        }

        /// <summary>
        /// The direct cast throws if the identity is not a Helix6User; a null identity is logged
        /// and answered with BadRequestException. Either Admin or AdminLists counts as admin, so
        /// holders of AdminLists skip every ownership check here.
        /// </summary>
        protected override bool IsUserAdmin(IUserIdentity helix6user)
        {
            var user = (Helix6User) helix6user;

            if (user == null)
            {
                _logger.Error("User is null on admin check");
                throw new BadRequestException();
            }

            if (user.Claims.Contains("Admin"))
                return true;

            if (user.Claims.Contains("AdminLists"))
                return true;

            return false;
        }

        private async Task DeletePlateListAsync(int id)
        {
            // Non-admins may delete only lists they own, and the owner is taken from the stored
            // list: user 7 deleting a list owned by 3 gets ModelDeleteNotAllowedException.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = await _userService.GetAsync(((Helix6User)Context.CurrentUser).Id).ConfigureAwait(false);
                var plateList = _plateListService.Get(id);
                if (plateList.OwnerId != user.Id)
                    throw new ModelDeleteNotAllowedException(typeof (PlateList), id,
                        "List not owned by the user");
            }

            await _plateListService.DeleteAsync(id).ConfigureAwait(false);
        }

        private async Task UpdatePlateListAsync(PlateListResource resource)
        {
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = await _userService.GetAsync(((Helix6User)Context.CurrentUser).Id).ConfigureAwait(false);
                var plate = _plateListService.Get(resource.Id);

                if (user == null || (plate.OwnerId != user.Id))
                {
                    throw new ModelUpdateNotAllowedException(typeof(PlateList), resource.Id,
                         "List not owned by the user");
                }
                // Non-admins cannot move ownership, because the stored OwnerId replaces whatever
                // the request sent; an admin's OwnerId is saved as given.
                resource.OwnerId = plate.OwnerId; //No users updating that, just admins
            }
            // RenewItemsExpiration is a request-only flag that ToModel does not carry, so it is
            // acted on here, before the list itself is updated.
            if (resource.RenewItemsExpiration)
            {
                _listItemService.UpdateRenewItemsExpirationAsync(resource.Id);
            }
            await _plateListService.UpdateAsync(resource.ToModel()).ConfigureAwait(false);
        }

        private async Task<int> CretePlateListAsync(PlateListResource resource)
        {
            // The owner comes from the caller and never from the request body: it is the current
            // user's id when there is a context, else 0.
            resource.OwnerId = 0;
            if (Context != null)
                resource.OwnerId = ((Helix6User) Context.CurrentUser).Id;
            var model = resource.ToModel();
            var plateList = await _plateListService.AddAsync(model).ConfigureAwait(false);
            return plateList.Id;
        }

        private PlateListResource GetPlateList(int id)
        {
            // A non-admin may read a list they own or one whose UserIds holds their id; otherwise
            // the list is reported as not found. For example, user 7 sees a list owned by 3 with
            // UserIds [7, 9] but not one with [9].
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var userId = ((Helix6User)Context.CurrentUser).Id;
                var list = _plateListService.Get(id);
                if (list.OwnerId != userId && !list.UserIds.Contains(userId))
                {
                    throw new ModelNotFoundException(typeof(PlateList), id);
                }
            }

            return _plateListService.Get(id).ToResource();
        }

        private System.Collections.Generic.List<PlateListResource> AllPlateLists()
        {
            // For non-admins the same owner-or-shared filter is applied in memory over All();
            // admins get every list.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var userId = ((Helix6User) Context.CurrentUser).Id;
                return
                    _plateListService.All().Where(s => s.OwnerId == userId|| s.UserIds.Contains(userId)).ToList().ToResource();
            }
            return _plateListService.All().ToResource();
        }

        private async Task<PagingResource<PlateListResource>> AllPlateListsPagedAsync(
            PagingResource<PlateListResource> pagingResource)
        {
            var spec = new PagingSpec<PlateList>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };

            // Here the owner-or-shared rule is handed to PagedAsync as the spec's FilterExpression
            // instead of being applied after loading.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var userId = ((Helix6User)Context.CurrentUser).Id;
                spec.FilterExpression = x => (x.OwnerId == userId || x.UserIds.Contains(userId));
            }
            return await ApplyToPageAsync(_plateListService.PagedAsync, spec, s => s.ToResource()).ConfigureAwait(false);
        }
    }
}
