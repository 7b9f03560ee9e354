/*
 * Exposes the SMTP settings through the config REST API while keeping the stored password out of
 * responses: reads return it blank, and a save with a blank password keeps the one already stored.
 */
using FluentValidation;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class SMTPConfigModule : PelrarixConfigModule<SMTPConfigResource>
    {
        /// <summary>
        /// Kept so SaveConfig can read the password currently stored.
        /// </summary>
        private readonly IHelixConfigService _configService;

        public SMTPConfigModule(IHelixConfigService configService, IAuditService auditService)
            : base(configService, auditService)
        {
            _configService = configService;
            // The port must lie in 1 to 65535 inclusive, so 0 and 65536 are rejected; the timeout
            // must be strictly positive.
            SharedValidator.RuleFor(s => s.SmtpPort).InclusiveBetween(1, 65535);
            SharedValidator.RuleFor(s => s.SmtpTimeout).GreaterThan(0);
        }

        protected override SMTPConfigResource ToResource(IConfigBaseService model)
        {
            return SMTPResourceMapper.ToResource(model as IHelixConfigService);
        }

        protected override SMTPConfigResource GetConfig()
        {
            var res = base.GetConfig();
            res.SmtpPassword = "";
            return res;
        }

        protected override void SaveConfig(SMTPConfigResource resource)
        {
            // An empty or whitespace password means "unchanged": the stored value is copied in
            // before the base save.
            if(resource.SmtpPassword.IsNullOrWhiteSpace())
                resource.SmtpPassword = _configService.SmtpPassword;

            base.SaveConfig(resource);
        }
    }
}
