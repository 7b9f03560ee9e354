/*
 * Holds the SMTP connection settings exchanged over REST; SMTPConfigModule returns SmtpPassword
 * empty on reads and treats a blank one as unchanged on saves.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class SMTPConfigResource : RestResource
    {
        public bool SmtpEnableSsl { get; set; }
        public int SmtpPort { get; set; }
        public string SmtpHost { get; set; }
        public int SmtpTimeout { get; set; }
        public bool SmtpUseDefaultCredentials { get; set; }
        public string SmtpPassword { get; set; }
        public string SmtpUsername { get; set; }
    }
}
