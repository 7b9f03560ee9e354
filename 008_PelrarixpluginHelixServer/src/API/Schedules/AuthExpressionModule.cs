/*
 * Exposes stored regular-expression entries with a description as a REST resource. The constructor
 * plugs six private handlers into the base module's delegate slots, fills the per-operation claim
 * lists and adds validation rules. Each handler converts between AuthExpressionResource and the
 * AuthExpression model through AuthExpressionResourceMapper and hands the work to
 * IAuthExpressionService. Writes map resource to model before calling the service, and reads map
 * the service's models back to resources.
 */
using FluentValidation;
using NLog;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    public class AuthExpressionModule : PelrarixRestModule<AuthExpressionResource>
    {
        private readonly IAuthExpressionService _authExpressionService;
        private readonly Logger _logger;

        public AuthExpressionModule(IAuthExpressionService authExpressionService, IAuditService auditService,
            ValidRegex validRegex,
            Logger logger) :
            base(auditService)
        {
            _authExpressionService = authExpressionService;
            _logger = logger;

            // Create, delete and update each list only "Schedules", while the get list holds both
            // "Basic" and "Schedules".
            CreateClaim.Add("Schedules");
            DeleteClaim.Add("Schedules");
            UpdateClaim.Add("Schedules");
            GetClaim.Add("Basic");
            GetClaim.Add("Schedules");

            GetResourceByIdAsync = GetAuthExpressionAsync;
            GetResourcePagedAsync = GetAuthExpressionsPagedAsync;
            GetResourceAllAsync = GetAllAsync;
            CreateResourceAsync = CreateAuthExpressionAsync;
            UpdateResourceAsync = UpdateAuthExpressionAsync;
            DeleteResourceAsync = DeleteAuthExpressionAsync;

            SharedValidator.RuleFor(s => s.Description).NotBlank();

            // The pattern text is checked by the injected ValidRegex validator, while Description
            // only has to be non-blank.
            SharedValidator.RuleFor(s => s.RegExpression).SetValidator(validRegex);

        }

        /// <summary>
        /// Copies page, page size and sort settings into a PagingSpec and lets the service's
        /// PagedAsync fill it. FilterKey and FilterValue are never read here, so this listing is
        /// unfiltered.
        /// </summary>
        private async Task<PagingResource<AuthExpressionResource>> GetAuthExpressionsPagedAsync(
            PagingResource<AuthExpressionResource> pagingResource)
        {
            var pagingSpec = new PagingSpec<AuthExpression>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };

            return
                await
                    ApplyToPageAsync(_authExpressionService.PagedAsync, pagingSpec, AuthExpressionResourceMapper.ToResource)
                        .ConfigureAwait(false);
        }

        private async Task DeleteAuthExpressionAsync(int id)
        {
            await _authExpressionService.DeleteAsync(id).ConfigureAwait(false);
        }

        private async Task UpdateAuthExpressionAsync(AuthExpressionResource resource)
        {
            // The Id travels inside the resource, so the row that gets updated is whichever Id the
            // caller sends.
            var authExpression = resource.ToModel();
            await _authExpressionService.UpdateAsync(authExpression).ConfigureAwait(false);
        }

        private async Task<int> CreateAuthExpressionAsync(AuthExpressionResource resource)
        {
            var authExpression = resource.ToModel();
            // The returned Id comes from the entity that AddAsync hands back, not from the
            // incoming resource, so any id the service sets is what the caller receives.
            authExpression = await _authExpressionService.AddAsync(authExpression).ConfigureAwait(false);
            return authExpression.Id;
        }

        private async Task<List<AuthExpressionResource>> GetAllAsync()
        {
            var authExpressions = await _authExpressionService.AllAsync().ConfigureAwait(false);
            return authExpressions.ToResource();
        }

        private async Task<AuthExpressionResource> GetAuthExpressionAsync(int id)
        {
            var authExpression = await _authExpressionService.GetAsync(id).ConfigureAwait(false);

            // If GetAsync yields null, ToResource returns null instead of throwing.
            return authExpression.ToResource();
        }
    }

    public class AuthExpressionResource : RestResource
    {
        public string RegExpression { get; set; }

        public string Description { get; set; }
    }

    /// <summary>
    /// Copies Description, Id and RegExpression field by field in both directions, and a null
    /// argument gives null back.
    /// </summary>
    public static class AuthExpressionResourceMapper
    {
        public static AuthExpressionResource ToResource(this AuthExpression model)
        {
            if (model == null)
                return null;

            return new AuthExpressionResource
            {
                Description = model.Description,
                Id = model.Id,
                RegExpression = model.RegExpression
            };
        }

        public static AuthExpression ToModel(this AuthExpressionResource resource)
        {
            if (resource == null)
                return null;

            return new AuthExpression
            {
                Description = resource.Description,
                Id = resource.Id,
                RegExpression = resource.RegExpression
            };
        }

        public static List<AuthExpressionResource> ToResource(this List<AuthExpression> models)
        {
            // Each element goes through the single-item ToResource, so a null element becomes a
            // null entry. A null list makes Select throw ArgumentNullException.
            return models.Select(ToResource).ToList();
        }
    }
}
