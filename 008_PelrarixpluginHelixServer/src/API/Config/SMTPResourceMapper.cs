/*
 * Maps the SMTP settings of the Helix configuration service into an SMTPConfigResource, returning
 * null for a null service.
 */
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public static class SMTPResourceMapper
    {
        public static SMTPConfigResource ToResource(this IHelixConfigService model)
        {
            if (model == null)
                return null;

            return new SMTPConfigResource
            {
                SmtpEnableSsl = model.SmtpEnableSsl,
                SmtpHost = model.SmtpHost,
                SmtpPassword = model.SmtpPassword,
                SmtpPort = model.SmtpPort,
                SmtpTimeout = model.SmtpTimeout,
                SmtpUsername = model.SmtpUsername,
                SmtpUseDefaultCredentials = model.SmtpUseDefaultCredentials
            };
        }
    }
}
