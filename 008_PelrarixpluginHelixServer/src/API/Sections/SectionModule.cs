/*
 * Exposes sections as a REST resource. The constructor wires the base module's get, list, create,
 * update, delete and paged handlers to methods here. Those methods convert between SectionResource
 * and the Section model through SectionResourceMapper and hand storage to ISectionService. The
 * constructor also adds rules to the base module's SharedValidator and adds "Zones" to the read
 * claim list. Paging copies the request's page, size and sort fields into a PagingSpec, and the
 * base ApplyToPageAsync then runs the service query and maps each record.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using FluentValidation;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Sections;

namespace Pelrarix.plugin.HelixServer.API.Sections
{

    public class SectionModule : PelrarixRestModule<SectionResource>
    {
        readonly Logger _logger;
        readonly ISectionService _sectionService;

        public SectionModule(IAuditService auditService, ISectionService sectionService, CameraExistsValidator validator, Logger logger) 
            : base(auditService)
        {
            _logger = logger;
            _sectionService = sectionService;
            GetResourceById = GetById;
            GetResourceAll = GetAll;
            CreateResourceAsync = CreateResAsync;
            DeleteResourceAsync = DeleteResAsync;
            UpdateResourceAsync = UpdateResAsync;
            GetResourcePagedAsync = GetPagedAsync;
            GetClaim.Add("Zones");
            // Distance and MaximumSeconds must both be greater than 1, so a value of exactly 1
            // fails. Both camera ids are checked by the same injected CameraExistsValidator
            // instance.
            SharedValidator.RuleFor(s => s.Name)
                .NotBlank();
            SharedValidator.RuleFor(s => s.MaximumSeconds)
                .GreaterThan(1);
            SharedValidator.RuleFor(s => s.Distance)
                .GreaterThan(1);
            SharedValidator.RuleFor(s => s.EntranceCameraId)
                .SetValidator(validator);
            SharedValidator.RuleFor(s => s.ExitCameraId)
                .SetValidator(validator);
        }

        async Task<PagingResource<SectionResource>> GetPagedAsync(PagingResource<SectionResource> pagingResource)
        {
            var pagingSpec = new PagingSpec<Section>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };
            // The service returns the filled spec, and the base helper maps each record with
            // SectionResourceMapper.ToResource.
            var result = await ApplyToPageAsync(_sectionService.PagedAsync, pagingSpec, SectionResourceMapper.ToResource).ConfigureAwait(false);
            return result;
        }

        async Task DeleteResAsync(int id)
        {
            await _sectionService.DeleteAsync(id).ConfigureAwait(false);
        }

        async Task UpdateResAsync(SectionResource resource)
        {
            var model = SectionResourceMapper.ToModel(resource);
            await _sectionService.UpdateAsync(model).ConfigureAwait(false);
        }

        async Task<int> CreateResAsync(SectionResource resource)
        {
            var model = SectionResourceMapper.ToModel(resource);
            // The id returned to the caller is read from the object that AddAsync hands back, not
            // from the mapped input model.
            var modeladd = await _sectionService.AddAsync(model).ConfigureAwait(false);
            return modeladd.Id;
        }

        List<SectionResource> GetAll()
        {
            return SectionResourceMapper.ToResource(_sectionService.GetAll());
        }

        SectionResource GetById(int id)
        {
            return SectionResourceMapper.ToResource(_sectionService.Get(id));
        }
    }

}
