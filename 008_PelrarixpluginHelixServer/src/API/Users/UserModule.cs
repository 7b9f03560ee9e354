/*
 * Exposes users as a REST resource whose handlers decide, for each caller, how much of the user
 * list is visible and which fields may change. Two claim checks drive this. IsUserAdmin passes on
 * "Admin" or "Users", and CanSeeOtherUsers passes on admin or on "AdminLists", "Lists" or "Zones";
 * callers who fail the second check are confined to their own record. Reads pass the installed
 * plugin feature numbers, and for non-admins the caller's id, to UserResourceMapper. Updates by
 * non-admins keep the stored claims and audit flag. An extra POST "test" route fills in Pushbullet
 * device lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using FluentValidation;
using FluentValidation.Validators;
using Nancy;
using Nancy.ModelBinding;
using Nancy.Responses;
using Nancy.Security;
using NLog;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.NotExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;
namespace Pelrarix.plugin.HelixServer.API.Users
{
    public class UserModule : PelrarixRestModule<UserResource>
    {
        readonly Logger _logger;
        readonly IUserService _userService;
        readonly IEnumerable<IHelix6Plugin> _helixPlugins;
        readonly IPushbulletService _pushbulletService;
        /// <summary>
        /// POST and PUT both run pushValidator on the whole resource. Only POST requires a
        /// non-blank password and a username that passes usernameValidator. Claims and Language are
        /// checked on both through SharedValidator.
        /// </summary>
        public UserModule(Logger logger, IUserService userService, IAuditService auditService, IEnumerable<IHelix6Plugin> helixPlugins, UsernameValidator usernameValidator, IPushbulletService pushbulletService, PushbulletValidator pushValidator) : base(auditService)
        {
            _logger = logger;
            _userService = userService;
            _helixPlugins = helixPlugins;
            _pushbulletService = pushbulletService;
            GetResourcePagedAsync = AllUsersPagedAsync;
            GetResourceAllAsync = AllUsersAsync;
            GetResourceByIdAsync = GetUserAsync;
            CreateResourceAsync = CreateUserAsync;
            UpdateResourceAsync = UpdateUserAsync;
            DeleteResourceAsync = DeleteUserAsync;
            // The resource read from the request body is never saved here; TestUser only fills in
            // its Pushbullet device lists and sends it back.
            Post["test", true] = async (ct, x) =>
            {
                return await TestUser(ReadResourceFromRequest(true)).ConfigureAwait(false);
            };
            //POST
            PostValidator.RuleFor(s => s.Username)
                .Cascade(CascadeMode.StopOnFirstFailure)
                .NotBlank()
                .SetValidator(usernameValidator);
            PostValidator.RuleFor(s => s.Password)
                .NotBlank();
            PostValidator.RuleFor(s=>s)
                .SetValidator(pushValidator);
            //PUT
            PutValidator.RuleFor(s => s)
                .SetValidator(pushValidator);
            // StopOnFirstFailure keeps a null Claims array from reaching ClaimsArrayValidator, and
            // a blank Language from reaching ValidLanguageValidator.
            SharedValidator.RuleFor(s => s.Claims)
                .Cascade(CascadeMode.StopOnFirstFailure)
                .NotNull()
                .SetValidator(new ClaimsArrayValidator());
            SharedValidator.RuleFor(s => s.Language)
                .Cascade(CascadeMode.StopOnFirstFailure)
                .NotBlank()
                .SetValidator(new ValidLanguageValidator());
            // Get and update list every claim in Claims.AllClaims, while create and delete list
            // only "Users". The get and update handlers then narrow what each caller sees or
            // changes.
            GetClaim.AddRange(Claims.AllClaims);
            CreateClaim.Add("Users");
            DeleteClaim.Add("Users");
            UpdateClaim.AddRange(Claims.AllClaims);
        }

        /// <summary>
        /// With a non-blank Pushbullet key, fetches that key's devices and keeps only the stored
        /// selected devices whose iden is still among them. For example, stored selections A and C
        /// checked against fetched devices A and B leave just A. The selection is set to null
        /// first, so no fetched devices or no stored selection leaves it null. If anything throws,
        /// the resource is returned as it stands.
        /// </summary>
        private async Task<JsonResponse<UserResource>> TestUser(UserResource userResource)
        {
            try
            {
                if (userResource.PushbulletApiKey.IsNotNullOrWhiteSpace())
            {
                var devices = await _pushbulletService.GetDevices(userResource.PushbulletApiKey).ConfigureAwait(false);
                userResource.AvailablePushbulletDevices = devices;
                userResource.SelectedPushbulletDevices = null;
                if (devices != null && devices.Count>0)
                {
                    // Stored selections come from the saved user with this resource's Id, not from
                    // the request body.
                    var user = await _userService.GetAsync(userResource.Id).ConfigureAwait(false);
                    var selectedDevices = user.PushbulletSelectedDevices?.Where(c => devices.Any(s => s.iden.Equals(c.iden)));
                    userResource.SelectedPushbulletDevices = selectedDevices?.ToList();
                }
            }
            }
            catch (Exception)
            {
            }
            return userResource.AsResponse();
        }

        /// <summary>
        /// Grants list-wide visibility to admins and to holders of "AdminLists", "Lists" or
        /// "Zones". A null identity raises BadRequestException.
        /// </summary>
        private bool CanSeeOtherUsers(IUserIdentity helix6user)
        {
            Helix6User userIdentity = (Helix6User)helix6user;
            if (userIdentity == null)
            {
                throw new BadRequestException();
            }
            if (IsUserAdmin(helix6user))
            {
                return true;
            }
            if (userIdentity.Claims.Contains("AdminLists"))
            {
                return true;
            }
            if (userIdentity.Claims.Contains("Lists"))
            {
                return true;
            }
            if (userIdentity.Claims.Contains("Zones"))
            {
                return true;
            }

            return false;

        }
        /// <summary>
        /// Treats the "Users" claim the same as "Admin". Other handlers use this result to decide
        /// whether claims may change and whether to pass the caller's id to the mapper.
        /// </summary>
        protected override bool IsUserAdmin(IUserIdentity helix6user)
        {
            Helix6User userIdentity = (Helix6User)helix6user;
            if (userIdentity == null)
            {
                throw new BadRequestException();
            }
            if (userIdentity.Claims.Contains("Admin"))
            {
                return true;
            }
            if (userIdentity.Claims.Contains("Users"))
            {
                return true;
            }
            return false;
        }
        async Task<PagingResource<UserResource>> AllUsersPagedAsync(PagingResource<UserResource> pagingResource)
        {
            var pagingSpec = new PagingSpec<User>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };
            // A caller without wide visibility gets a filter that matches only their own id, so
            // the page holds at most one record.
            if (Context != null)
            {
                if (!CanSeeOtherUsers(Context.CurrentUser))
                {
                    int userId = ((Helix6User)Context.CurrentUser).Id;
                    pagingSpec.FilterExpression = x => x.Id == userId;
                }
            }
            // Admins pass 0; anyone else passes their own id, which the mapper receives as its
            // third argument.
            int userIdToHide = 0;
            if (!IsUserAdmin(Context.CurrentUser))
            {
                userIdToHide = ((Helix6User) Context.CurrentUser).Id;
            }
           var result = await ApplyToPageUserAsync(_userService.PagedAsync, pagingSpec, UserResourceMapper.ToUserResource,userIdToHide).ConfigureAwait(false);
         return result;
        }

        /// <summary>
        /// Runs the paged query, then maps every record with the current plugin feature numbers and
        /// the given id. Page, size, sort and total are copied from the spec the service returns,
        /// so they reflect whatever the service set.
        /// </summary>
        protected async Task<PagingResource<UserResource>> ApplyToPageUserAsync<User>(Func<PagingSpec<User>, Task<PagingSpec<User>>> function, PagingSpec<User> pagingSpec, Func<User,List<int>, int,UserResource> mapper,int preserveApiKey)
        {
            pagingSpec = await function(pagingSpec).ConfigureAwait(false);
            List<int> pluginIds = _helixPlugins.Select(s => s.FeatureNumber).ToList();
            return new PagingResource<UserResource>
            {
                Page = pagingSpec.Page,
                PageSize = pagingSpec.PageSize,
                SortDirection = pagingSpec.SortDirection,
                SortKey = pagingSpec.SortKey,
                TotalRecords = pagingSpec.TotalRecords,
                Records = pagingSpec.Records.Select(s=>mapper( s, pluginIds, preserveApiKey)).ToList()
            };
        }


        /// <summary>
        /// Password is blanked on the resource only after mapping, so the model passed to
        /// UpdateAsync still holds the submitted value.
        /// </summary>
        async Task UpdateUserAsync(UserResource userResource)
        {
            var user = UserResourceMapper.ToModel(userResource);
            userResource.Password = "";
            var originalUser = await _userService.GetAsync(user.Id).ConfigureAwait(false);
            if (Context != null)
            {
                // Non-admins may edit only their own record, and they cannot change their own
                // claims or audit flag because both are copied from the stored user.
                if (!IsUserAdmin(Context.CurrentUser))
                {
                    Helix6User originalContextUser = (Helix6User) Context.CurrentUser;
                    if (originalContextUser.Id != user.Id)
                    {
                        throw new ModelUpdateNotAllowedException(typeof(User), user.Id,
                            "Can not modify another user properties");
                    }
                    user.Claims = originalUser.Claims;
                    user.Audited = originalUser.Audited;
                }
            }
            // A reset creates a new 32-character hex key from a GUID with its four hyphens
            // removed. Otherwise the stored key is kept and any key in the body is ignored.
            if (userResource.ResetApiKey)
            {
                user.ApiKey = Guid.NewGuid().ToString().Replace("-", "");
            }
            else
            {
                user.ApiKey = originalUser.ApiKey;
            }
            await _userService.UpdateAsync(user).ConfigureAwait(false);
        }
        async Task DeleteUserAsync(int id)
        {
            await _userService.DeleteAsync(id).ConfigureAwait(false);
        }

        async Task<int> CreateUserAsync(UserResource userResource)
        {
            var user = UserResourceMapper.ToModel(userResource);
            // The id returned comes from the saved user; the resource's password is blanked only
            // after saving.
            var savedUser = await _userService.AddAsync(user).ConfigureAwait(false);
            userResource.Password = "";
            return savedUser.Id;
        }

        async Task<UserResource> GetUserAsync(int id)
        {
            var user = await _userService.GetAsync(id).ConfigureAwait(false);
            if (Context!=null)
            {
                // A caller limited to themselves gets ModelNotFoundException for any other id, so
                // other users look absent. Their own record comes back with Audited forced to
                // false.
                if (!CanSeeOtherUsers(Context.CurrentUser))
                {
                    if (((Helix6User)Context.CurrentUser).Id!=user.Id)
                    {
                        throw new ModelNotFoundException(typeof(User), user.Id);
                    }
                    user.Audited = false;
                }
            }
            // As in paging, admins pass 0 to the mapper and others pass their own id.
            int userId = 0;
            if (!IsUserAdmin(Context.CurrentUser))
            {
                userId = ((Helix6User) Context.CurrentUser).Id;
            }
            return UserResourceMapper.ToUserResource(user, _helixPlugins.Select(s => s.FeatureNumber).ToList(),userId);
        }

        /// <summary>
        /// Restricted callers get a one-item list of themselves, built from a fresh lookup with the
        /// password blanked and Audited false. Everyone else gets every user, each with the
        /// password blanked.
        /// </summary>
        async Task<List<UserResource>> AllUsersAsync()
        {
            var userId = 0;
            if (Context != null)
            {
                if (!CanSeeOtherUsers(Context.CurrentUser))
                {
                    User user = await _userService.GetAsync(((Helix6User) Context.CurrentUser).Id).ConfigureAwait(false);
                    UserResource resource = UserResourceMapper.ToUserResource(user,
                        _helixPlugins.Select(s => s.FeatureNumber).ToList(), 0);
                    userId = resource.Id;
                    resource.Password = "";
                    resource.Audited = false;
                    return new List<UserResource>
                    {
                        resource
                    };
                }
            }
            try
            {
                // On this path the caller's own id goes to the mapper for admins too. If reading
                // it throws, userId stays 0.
                userId = ((Helix6User) Context.CurrentUser).Id;
            }
            catch (Exception)
            {
                //se va a generar una excepción cuando intentes probar un usuario que todavía no es.
            }
            var allUsers = await _userService.AllAsync().ConfigureAwait(false);
            return UserResourceMapper.ToResource(allUsers, _helixPlugins.Select(s => s.FeatureNumber).ToList(),userId)
                 .Select( r =>
                 {
                     r.Password = "";
                     return r;
                 }).ToList();
        }

    }
}
