/*
 * Exposes schedules as a REST resource by wiring the base module's resource delegates to
 * IScheduleService calls, mapping between ScheduleResource and Schedule in each direction. The
 * constructor also sets the claims for each kind of request and the shared validation rules.
 */
using System;
using System.Threading.Tasks;
using FluentValidation;
using Nancy.ModelBinding;
using Pelrarix.Core.Datastore;
using NLog;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Schedules;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    public class ScheduleModule : PelrarixRestModule<ScheduleResource>
    {
        private readonly Logger _logger;
        private readonly IScheduleService _scheduleService;

        public ScheduleModule(IScheduleService scheduleService,
            
            TimeFrameArrayExistsValidator validTimeFrameArrayValidator,
            IAuditService auditService, Logger logger)
            : base(auditService)
        {
            _scheduleService = scheduleService;

            _logger = logger;
            GetResourceAllAsync = GetAllSchedulesAsync;
            GetResourcePagedAsync = GetAllSchedulesPagedAsync;
            GetResourceByIdAsync = id => GetScheduleAsync(id);
            CreateResourceAsync = CreateScheduleAsync;
            UpdateResourceAsync = UpdateScheduleAsync;
            DeleteResourceAsync = DeleteScheduleAsync;

            // Create, update and delete list only the Schedules claim, while GetClaim lists Basic,
            // Authorizations, Schedules and Zones.
            CreateClaim.Add("Schedules");
            UpdateClaim.Add("Schedules");
            DeleteClaim.Add("Schedules");
            GetClaim.Add("Basic");
            GetClaim.Add("Authorizations");
            GetClaim.Add("Schedules");
            GetClaim.Add("Zones");

            SharedValidator.RuleFor(s => s.Description).NotBlank();

            // StopOnFirstFailure keeps the time-frame validator from running when TimeFrameIds is
            // null, so a null list reports only the NotNull failure.
            SharedValidator.RuleFor(s => s.TimeFrameIds).Cascade(CascadeMode.StopOnFirstFailure).NotNull()
                .SetValidator(validTimeFrameArrayValidator);
            SharedValidator.RuleFor(s => s.Id).SetValidator(new DateLimitedValidator());
        }

        private async Task DeleteScheduleAsync(int id)
        {
            await _scheduleService.DeleteAsync(id).ConfigureAwait(false);
        }

        private async Task UpdateScheduleAsync(ScheduleResource resource)
        {
            // The model that the service returns is not used, so the update completes with no
            // result.
            var model = await _scheduleService.UpdateAsync(resource.ToModel()).ConfigureAwait(false);
        }

        private async Task<int> CreateScheduleAsync(ScheduleResource resource)
        {
            var model = resource.ToModel();
            // The model returned by the service supplies the Id, which goes back to the caller as
            // the new resource's id.
            model = await _scheduleService.AddAsync(model).ConfigureAwait(false);
            return model.Id;
        }

        private async Task<ScheduleResource> GetScheduleAsync(int id)
        {
            var model = await _scheduleService.GetAsync(id).ConfigureAwait(false);
            // If the service returns null, ToResource passes it through as a null resource.
            return model.ToResource();
        }

        private async Task<PagingResource<ScheduleResource>> GetAllSchedulesPagedAsync(
            PagingResource<ScheduleResource> pagingResource)
        {
            // Copies the client's page, size and sort fields into a PagingSpec for the service,
            // and ApplyToPageAsync is given ToResource to map each Schedule.
            var pagingSpec = new PagingSpec<Schedule>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };

            var result =
                await
                    ApplyToPageAsync(_scheduleService.PagedAsync, pagingSpec, ScheduleResourceMapper.ToResource).ConfigureAwait(false);
            return result;
        }

        private async Task<System.Collections.Generic.List<ScheduleResource>> GetAllSchedulesAsync()
        {
            var schedules = await _scheduleService.AllAsync().ConfigureAwait(false);
            return schedules.ToResource();
        }
    }
}
