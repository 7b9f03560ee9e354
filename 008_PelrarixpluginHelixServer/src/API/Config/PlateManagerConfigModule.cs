/*
 * Serves the plate manager settings as a REST config resource, validating the image path and the
 * day limits, and maps the service back through PlateManagerConfigMapper.
 */
using FluentValidation;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class PlateManagerConfigModule : PelrarixConfigModule<PlateManagerConfigResource>
    {
        public PlateManagerConfigModule(IHelixConfigService configService, IAuditService auditService, PathExistValidator pathExistValidator)
            : base(configService, auditService)
        {
            // When gates the whole rule, so an empty or whitespace path is accepted without
            // checks; otherwise IsValidPath runs first, and because of StopOnFirstFailure the
            // existence check runs only on a path that passed it.
            SharedValidator.RuleFor(c => c.ImagePath).Cascade(CascadeMode.StopOnFirstFailure).IsValidPath().SetValidator(pathExistValidator).When(c => !string.IsNullOrWhiteSpace(c.ImagePath));
            // Each day limit must be zero or more; -1 is rejected, 0 passes.
            SharedValidator.RuleFor(c => c.ImageDaysLimit).GreaterThanOrEqualTo(0);
            SharedValidator.RuleFor(c => c.PlateDaysLimit).GreaterThanOrEqualTo(0);
            SharedValidator.RuleFor(c => c.AforoDaysLimit).GreaterThanOrEqualTo(0);
        }

        protected override PlateManagerConfigResource ToResource(IConfigBaseService model)
        {
            return PlateManagerConfigMapper.ToResource(model as IHelixConfigService);
        }
    }
}
