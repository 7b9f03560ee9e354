/*
 * Exposes time frames through the REST module base class. The constructor plugs one private
 * handler into each of the base class's list, paged, get, create, update and delete slots, sets
 * the claims each operation lists, and registers field rules on the shared validator. Each handler
 * converts between TimeFrameResource and the service's TimeFrame with the mapper extensions and
 * awaits ITimeFrameService with ConfigureAwait(false), so the continuation need not resume on the
 * captured context. The handlers keep no state besides the injected service and logger.
 */
namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    using System.Threading.Tasks;
    using NLog;
    using FluentValidation;
    using FluentValidation.Validators;
    using Services.Audits;
    using Services.Schedules;
    using REST;
    using REST.Validation;
    using Nancy.REST;
    using Nancy.REST.Validation;

    public class TimeFrameModule : PelrarixRestModule<TimeFrameResource>
    {
        private readonly Logger _logger;

        private readonly ITimeFrameService _timeFrameService;

        public TimeFrameModule(ITimeFrameService timeFrameService, IAuditService auditService, Logger logger)
            : base(auditService)
        {
            _timeFrameService = timeFrameService;
            _logger = logger;

            // Each delegate fills the matching slot on the base class, which decides when and how
            // it is invoked.
            GetResourceAllAsync = GetAllTimeFramesAsync;
            GetResourcePagedAsync = GetAllTimeFramesPagedAsync;
            GetResourceByIdAsync = GetTimeFrameAsync;
            CreateResourceAsync = CreateTimeFrameAsync;
            UpdateResourceAsync = UpdateTimeFrameAsync;
            DeleteResourceAsync = DeleteTimeFrameAsync;

            // Create, update and delete list only the Schedules claim, while reads list both Basic
            // and Schedules; how these lists are checked is left to the base class.
            CreateClaim.Add("Schedules");
            DeleteClaim.Add("Schedules");
            UpdateClaim.Add("Schedules");
            
            GetClaim.Add("Basic");
            GetClaim.Add("Schedules");

            //  Validation criteria
            SharedValidator.RuleFor(s => s.DaysOfWeek).Cascade(CascadeMode.StopOnFirstFailure).SetValidator(new NotNullValidator()).NotEmptyCollection<TimeFrameResource, System.DayOfWeek>();
            // As with DaysOfWeek, StopOnFirstFailure makes a null list stop at the null check
            // instead of also failing the emptiness check, and only a non-empty Months list
            // reaches TimeFrameMonthValidator.
            SharedValidator.RuleFor(s => s.Months).Cascade(CascadeMode.StopOnFirstFailure).SetValidator(new NotNullValidator()).NotEmptyCollection<TimeFrameResource, int>().SetValidator(new TimeFrameMonthValidator());
            SharedValidator.RuleFor(s => s.Description).NotBlank<TimeFrameResource>();
            // Bounds are inclusive, so 1 and 31 pass while 0 and 32 fail; the range check alone
            // does not look at the month, and StartYear and StopYear get no range rule of their
            // own.
            SharedValidator.RuleFor(s => s.StartDay).SetValidator(new InclusiveBetweenValidator(1, 31));
            SharedValidator.RuleFor(s => s.StopDay).SetValidator(new InclusiveBetweenValidator(1, 31));
            // Hours use 0 to 23 and minutes 0 to 59, the ranges of a 24-hour clock.
            SharedValidator.RuleFor(s => s.StartHour).SetValidator(new InclusiveBetweenValidator(0, 23));
            SharedValidator.RuleFor(s => s.StopHour).SetValidator(new InclusiveBetweenValidator(0, 23));
            SharedValidator.RuleFor(s => s.StartMinute).SetValidator(new InclusiveBetweenValidator(0, 59));
            SharedValidator.RuleFor(s => s.StopMinute).SetValidator(new InclusiveBetweenValidator(0, 59));
            // The three custom validators are attached to the Id rule and run in order, and
            // StopOnFirstFailure skips the later ones once one of them fails.
            SharedValidator.RuleFor(s => s.Id).Cascade(CascadeMode.StopOnFirstFailure).SetValidator(new TimeFrameYearValidator()).SetValidator(new TimeFrameDayValidator()).SetValidator(new TimeFrameTimeValidator());
            
        }
        private async Task DeleteTimeFrameAsync(int id)
        {
            await _timeFrameService.DeleteAsync(id).ConfigureAwait(false);
        }

        private async Task UpdateTimeFrameAsync(TimeFrameResource resource)
        {
            // ToModel copies the resource's Id into the model, which is how the service is told
            // which record to update.
            var model = resource.ToModel();

            // call service
            await _timeFrameService.UpdateAsync(model).ConfigureAwait(false);
        }

        /// <summary>
        /// Returns the Id of the model the service hands back, not the one sent in, so any Id the
        /// service assigns is what the caller receives.
        /// </summary>
        private async Task<int> CreateTimeFrameAsync(TimeFrameResource resource)
        {
            var model = resource.ToModel();

            // call service
            model = await _timeFrameService.AddAsync(model).ConfigureAwait(false);
            return model.Id;
        }

        private async Task<TimeFrameResource> GetTimeFrameAsync(int id)
        {
            var model = await _timeFrameService.GetAsync(id).ConfigureAwait(false);
            // If the service returns null, ToResource maps it to null rather than throwing.
            return model.ToResource();
        }

        private async Task<PagingResource<TimeFrameResource>> GetAllTimeFramesPagedAsync(PagingResource<TimeFrameResource> pagingResource)
        {
            // Only page, page size, sort key and sort direction are copied; ApplyToPageAsync runs
            // the service's paged query with this spec and maps each TimeFrame through ToResource.
            var pagingSpec = new Pelrarix.Core.Datastore.PagingSpec<TimeFrame>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };

            return await ApplyToPageAsync(_timeFrameService.PagedAsync, pagingSpec, TimeFrameResourceMapper.ToResource).ConfigureAwait(false);
        }

        private async Task<System.Collections.Generic.List<TimeFrameResource>> GetAllTimeFramesAsync()
        {
            // The list overload of ToResource maps each model to one resource, keeping the same
            // order.
            var modelList = await _timeFrameService.AllAsync().ConfigureAwait(false);
            return modelList.ToResource();
        }


    }
}
