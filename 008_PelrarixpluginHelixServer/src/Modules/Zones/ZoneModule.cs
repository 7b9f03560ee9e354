using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using FluentValidation;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Modules.Zones
{
    /// <summary>The zones (/api/zone): read with Basic or Zones, changed with Zones.</summary>
    public class ZoneModule : PelrarixRestModule<ZoneResource>
    {
        private readonly IZoneService _zoneService;

        public ZoneModule(IZoneService zoneService, IAuditService auditService, ScheduleArrayValidator scheduleValidator,
            UserArrayExistsValidator userValidator, ZoneExistsValidator zoneValidator)
            : base(auditService)
        {
            _zoneService = zoneService;

            GetResourceAll = () => _zoneService.All().ToResource();
            GetResourcePagedAsync = GetPagedAsync;
            GetResourceById = id => _zoneService.Get(id).ToResource();
            CreateResourceAsync = async resource => (await _zoneService.AddAsync(resource.ToModel()).ConfigureAwait(false)).Id;
            UpdateResourceAsync = resource => _zoneService.UpdateAsync(resource.ToModel());
            DeleteResourceAsync = id => _zoneService.DeleteAsync(id);

            GetClaim.Add("Basic");
            GetClaim.Add("Zones");
            CreateClaim.Add("Zones");
            UpdateClaim.Add("Zones");
            DeleteClaim.Add("Zones");

            SharedValidator.RuleFor(z => z.Name).NotBlank();
            SharedValidator.RuleFor(z => z.ScheduleIds).SetValidator(scheduleValidator);
            SharedValidator.RuleFor(z => z.UserIds).SetValidator(userValidator);
            SharedValidator.RuleFor(z => z.ParentZoneId).SetValidator(zoneValidator).When(z => z.ParentZoneId != 0);
        }

        private Task<PagingResource<ZoneResource>> GetPagedAsync(PagingResource<ZoneResource> pagingResource)
        {
            var pagingSpec = new PagingSpec<Zone>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };
            return ApplyToPageAsync(_zoneService.PagedAsync, pagingSpec, ZoneResourceMapper.ToResource);
        }
    }

    public static class ZoneResourceMapper
    {
        public static ZoneResource ToResource(this Zone model)
        {
            if (model == null) return null;
            return new ZoneResource
            {
                Id = model.Id,
                Name = model.Name,
                ScheduleIds = model.ScheduleIds,
                ParentZoneId = model.ParentZoneId,
                InheritSchedules = model.InheritSchedules,
                UserIds = model.UserIds,
                SpeedAlarm = model.SpeedAlarm,
                SpeedLimit = model.SpeedLimit,
                ProwlingAlarm = model.ProwlingAlarm,
                KamikazeAlarm = model.KamikazeAlarm,
                ProwlingTimesDetected = model.ProwlingTimesDetected,
                ProwlingMinutes = model.ProwlingMinutes,
                TownCode = model.TownCode
            };
        }

        public static Zone ToModel(this ZoneResource resource)
        {
            return new Zone
            {
                Id = resource.Id,
                Name = resource.Name,
                ScheduleIds = resource.ScheduleIds,
                ParentZoneId = resource.ParentZoneId,
                InheritSchedules = resource.InheritSchedules,
                UserIds = resource.UserIds,
                SpeedAlarm = resource.SpeedAlarm,
                SpeedLimit = resource.SpeedLimit,
                ProwlingAlarm = resource.ProwlingAlarm,
                KamikazeAlarm = resource.KamikazeAlarm,
                ProwlingTimesDetected = resource.ProwlingTimesDetected,
                ProwlingMinutes = resource.ProwlingMinutes,
                TownCode = resource.TownCode
            };
        }

        public static List<ZoneResource> ToResource(this IEnumerable<Zone> models)
        {
            return models.Select(ToResource).ToList();
        }
    }
}
