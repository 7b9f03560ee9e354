/*
 * Serves the server settings as a REST config resource, bounding the login and audit values, and
 * maps the service back through ServerConfigMapper.
 */
using FluentValidation;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class ServerConfigModule : PelrarixConfigModule<ServerConfigResource>
    {
        public ServerConfigModule(IHelixConfigService configService, IAuditService auditService, PathExistValidator pathExistValidator)
            : base(configService, auditService)
        {
            // DisableTime only needs to be non-negative; MaximumLoginTries must be 0 to 10 and
            // AuditDaysLimit 0 to 3600 inclusive, so 11 tries or 3601 days are rejected.
            SharedValidator.RuleFor(c => c.DisableTime).GreaterThanOrEqualTo(0);
            SharedValidator.RuleFor(c => c.MaximumLoginTries).GreaterThanOrEqualTo(0).LessThanOrEqualTo(10);
            SharedValidator.RuleFor(c => c.AuditDaysLimit).GreaterThanOrEqualTo(0).LessThanOrEqualTo(3600);
        }

        protected override ServerConfigResource ToResource(IConfigBaseService model)
        {
            return ServerConfigMapper.ToResource(model as IHelixConfigService);
        }
    }
}
