/*
 * Exposes the alert settings of the Helix configuration service as a REST config resource: it
 * registers validation rules for submitted values and maps the service to an AlertConfigResource
 * through AlertResourceMapper.
 */
using FluentValidation;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class AlertConfigModule : PelrarixConfigModule<AlertConfigResource>
    {
        public AlertConfigModule(IHelixConfigService configService, IAuditService auditService)
            : base(configService, auditService)
        {
            SharedValidator.RuleFor(s => s.SecondsBetweenAlerts).GreaterThanOrEqualTo(0);
            // StopOnFirstFailure reports only the first broken check: a null address fails
            // NotNull, and NotEmpty is not run.
            SharedValidator.RuleFor(s => s.AlertEmailFromAddress).Cascade(CascadeMode.StopOnFirstFailure).NotNull().NotEmpty();
            // Both distances must lie in 0 to 3; 4 fails LessThanOrEqualTo, while -1 fails the
            // lower bound and stops there.
            SharedValidator.RuleFor(s => s.BlacklistLevenshteinDistance).Cascade(CascadeMode.StopOnFirstFailure).GreaterThanOrEqualTo(0).LessThanOrEqualTo(3);
            SharedValidator.RuleFor(s => s.TimeInZonePlateDistance).Cascade(CascadeMode.StopOnFirstFailure).GreaterThanOrEqualTo(0).LessThanOrEqualTo(3);
        }

        /// <summary>
        /// The as cast gives null when the model is not an IHelixConfigService, and the mapper then
        /// returns null.
        /// </summary>
        protected override AlertConfigResource ToResource(IConfigBaseService model)
        {
            return AlertResourceMapper.ToResource(model as IHelixConfigService);
        }
    }
}
