/*
 * Copies the seven SMTP settings held by the configuration service into an SMTPConfigResource for
 * the config API, and returns null when no service is given.
 */
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Users;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public static class SMTPResourceMapper
    {
        public static SMTPConfigResource ToResource(this IHelixConfigService model)
        {
            if (model == null)
                return null;
            return new SMTPConfigResource()
            {
                SmtpEnableSsl = model.SmtpEnableSsl,
                SmtpHost = model.SmtpHost,
                SmtpPassword = model.SmtpPassword,
                SmtpPort = model.SmtpPort,
                SmtpTimeout = model.SmtpTimeout,
                SmtpUseDefaultCredentials = model.SmtpUseDefaultCredentials,
                SmtpUsername = model.SmtpUsername
            };
        }
    }
}
