/*
 * Serves plate authorizations over REST, where each one ties a plate to zone schedules within an
 * ActiveFrom to ActiveUntil window. The constructor plugs the private CRUD handlers and an
 * export-path builder into the base module, adds "Authorizations" to every claim list and sets
 * validation rules. Writes go from resource through ToModel to IAuthorizationService, and reads
 * map the service's models back through ToResource. The paged handler also turns parallel JSON
 * arrays of filter keys and values into substring predicates joined with AND before the service
 * runs the query.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using FluentValidation;
using LinqKit;
using NLog;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Modules.Zones;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Schedules;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    public class AuthorizationResource : RestResource, IDateLimited
    {
        public ZoneResource _zone;
        public string Plate { get; set; }
        public DateTime ActiveFrom { get; set; }
        public DateTime ActiveUntil { get; set; }
        /// <summary>
        /// ZoneSchedules is what counts on writes: ToModel rebuilds ZoneIds from it and ignores any
        /// ZoneIds sent in the resource.
        /// </summary>
        public List<ZoneSchedulesTag> ZoneSchedules { get; set; }
        public List<int> ZoneIds { get; set; }
        public string Description { get; set; }
        public string Comments { get; set; }
    }

    public static class AuthorizationResourceMapper
    {
        public static AuthorizationResource ToResource(this Authorization model)
        {
            if (model == null)
                return null;

            return new AuthorizationResource
            {
                ActiveFrom = model.ActiveFrom,
                ActiveUntil = model.ActiveUntil,
                Id = model.Id,
                Plate = model.Plate,
                ZoneSchedules = model.ZoneSchedules,
                ZoneIds = model.ZoneIds,
                Description = model.Description,
                Comments = model.Comments
            };
        }

        public static Authorization ToModel(this AuthorizationResource resource)
        {
            if (resource == null)
                return null;

            return new Authorization
            {
                ActiveFrom = resource.ActiveFrom,
                ActiveUntil = resource.ActiveUntil,
                Id = resource.Id,
                Plate = resource.Plate,
                ZoneSchedules = resource.ZoneSchedules,
                ZoneIds = resource.ZoneSchedules.Select(s => s.ZoneId).Distinct().ToList(),
                Description = resource.Description,
                Comments = resource.Comments
            };
        }

        public static List<AuthorizationResource> ToResource(this IEnumerable<Authorization> models)
        {
            // Null elements map to null entries, and a null sequence makes Select throw.
            return models.Select(ToResource).ToList();
        }
    }

    public class AuthorizationModule : PelrarixRestModule<AuthorizationResource>
    {
        private readonly IAuthorizationService _authorizationService;
        private readonly IResourceExporter _resourceExporter;
        private readonly Logger _logger;

        public AuthorizationModule(IAuthorizationService authorizationService, IAuditService auditService,
            IResourceExporter resourceExporter, Logger logger,
            AuthorizationZoneSchedulesValidator validator) :
            base(auditService)
        {
            _authorizationService = authorizationService;
            _resourceExporter = resourceExporter;
            _logger = logger;
            GetResourceByIdAsync = GetAuthorizationAsync;
            GetResourcePagedAsync = GetAuthorizationsPagedAsync;
            GetResourceAllAsync = GetAllAsync;
            CreateResourceAsync = CreateAuthorizationAsync;
            UpdateResourceAsync = UpdateAuthorizationAsync;
            DeleteResourceAsync = DeleteAuthorizationAsync;
            GetExport = Export;
            UpdateClaim.Add("Authorizations");
            CreateClaim.Add("Authorizations");
            DeleteClaim.Add("Authorizations");
            GetClaim.Add("Authorizations");

            SharedValidator.RuleFor(s => s.Plate).NotBlank();
            // StopOnFirstFailure halts at the first failing rule. A null list therefore stops at
            // NotNull, and the injected AuthorizationZoneSchedulesValidator only sees a list that
            // is both non-null and non-empty.
            SharedValidator.RuleFor(s => s.ZoneSchedules)
                .Cascade(CascadeMode.StopOnFirstFailure)
                .NotNull()
                .NotEmptyCollection()
                .SetValidator(validator);
            SharedValidator.RuleFor(s => s.ActiveFrom).NotNull();
            SharedValidator.RuleFor(s => s.ActiveUntil).NotNull();
            SharedValidator.RuleFor(s => s.Id).SetValidator(new DateLimitedValidator());
        }

        private string Export()
        {
            // Only builds a path: a new GUID file name with a .csv extension inside the exporter's
            // temp folder, so each call yields a distinct name. Nothing is written to the file
            // here.
            return Path.Combine(_resourceExporter.GetTempFolder(), $"{Guid.NewGuid().ToString()}.csv");
        }

        private async Task<PagingResource<AuthorizationResource>> GetAuthorizationsPagedAsync(
            PagingResource<AuthorizationResource> pagingResource)
        {
            var pagingSpec = new PagingSpec<Authorization>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };

            // Filtering runs only when FilterKey is non-empty. Both parameters are JSON arrays of
            // strings, and keys are matched to values by position.
            if (pagingResource.FilterKey != null && pagingResource.FilterKey.Length > 0)
            {
                var filterKey = Json.Deserialize<List<string>>(pagingResource.FilterKey).ToArray();
                var filterValue = Json.Deserialize<List<string>>(pagingResource.FilterValue).ToArray();

                // When the counts differ, for example two keys and one value, an empty page comes
                // back and the service is never called. ApplyToPage is given a function that
                // returns the spec already set to zero records.
                if (filterKey.Length != filterValue.Length)
                {
                    pagingSpec.TotalRecords = 0;
                    pagingSpec.Records = new List<Authorization>();
                    return ApplyToPage(x => pagingSpec, pagingSpec, AuthorizationResourceMapper.ToResource);
                }

                // Each pair adds one Contains predicate, joined with AND through AddExpression.
                // Keys plate and comments therefore keep only rows whose Plate and Comments both
                // contain the given texts. Unrecognised keys fall to default and add nothing.
                for (var i = 0; i < filterKey.Length; i++)
                {
                    var key = filterKey[i];
                    var value = filterValue[i];
                    try
                    {
                        switch (key)
                        {
                            case "plate":
                                // The value is itself passed through Json.Deserialize before use.
                                // Because plate is declared inside the loop body, each lambda
                                // captures its own iteration's value.
                                var plate = Json.Deserialize(value);
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => x.Plate.Contains(plate), PredicateOperator.And);
                                break;
                            case "description":
                                var desc = Json.Deserialize(value);
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => x.Description.Contains(desc), PredicateOperator.And);
                                break;
                            case "comments":
                                var comments = Json.Deserialize(value);
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression,
                                    x => x.Comments.Contains(comments), PredicateOperator.And);
                                break;
                            default:
                                break;
                        }
                    }
                    catch (Exception e)
                    {
                        _logger.Error(e, "Error parsing authorization query");
                    }
                }
            }

            return
                await ApplyToPageAsync(_authorizationService.PagedAsync, pagingSpec, AuthorizationResourceMapper.ToResource)
                    .ConfigureAwait(false);
        }

        private async Task DeleteAuthorizationAsync(int id)
        {
            await _authorizationService.DeleteAsync(id).ConfigureAwait(false);
        }

        private async Task UpdateAuthorizationAsync(AuthorizationResource resource)
        {
            // ToModel recomputes ZoneIds from ZoneSchedules, so an update stores zone ids that
            // match the schedules sent.
            var authorization = resource.ToModel();
            await _authorizationService.UpdateAsync(authorization).ConfigureAwait(false);
        }

        private async Task<int> CreateAuthorizationAsync(AuthorizationResource resource)
        {
            var authorization = resource.ToModel();
            authorization = await _authorizationService.AddAsync(authorization).ConfigureAwait(false);
            // Returns the Id of the entity that AddAsync returns rather than the Id of the input.
            return authorization.Id;
        }

        private async Task<List<AuthorizationResource>> GetAllAsync()
        {
            var authorizations = await _authorizationService.AllAsync().ConfigureAwait(false);
            return authorizations.ToResource();
        }

        private async Task<AuthorizationResource> GetAuthorizationAsync(int id)
        {
            var authorization = await _authorizationService.GetAsync(id).ConfigureAwait(false);

            // A null result from GetAsync maps to null rather than throwing.
            return authorization.ToResource();
        }
    }
}
