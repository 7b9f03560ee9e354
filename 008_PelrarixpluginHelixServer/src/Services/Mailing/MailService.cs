/*
 * Sends e-mail through an SMTP client that is built fresh on each call from the current
 * IHelixConfigService values. SendEmail asks GetSmtpClient for a client and throws
 * SmtpNotConfiguredException if the settings are incomplete. It then copies the sender,
 * recipients, cleaned subject, body and attachments into one MailMessage and sends it. Each
 * recipient and attachment is logged at trace level. A failed send is logged and does not reach
 * the caller.
 */
using System.Net;
using System.Net.Mail;
using System.Text.RegularExpressions;
using Pelrarix.Common.Extensions;
using System.Collections.Generic;
using NLog;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.Services.Mailing
{
    public class MailService : IMailService
    {
        private readonly IHelixConfigService _configService;
        readonly Logger _logger;

        public MailService(IHelixConfigService configService, Logger logger)
        {
            _logger = logger;
            _configService = configService;
        }

        /// <summary>
        /// Returns null when any required setting is missing: a port of zero or less, a blank host,
        /// or a blank username without default credentials. SendEmail treats null as "not
        /// configured".
        /// </summary>
        SmtpClient GetSmtpClient()
        {
            var enableSsl = _configService.SmtpEnableSsl;
            var port = _configService.SmtpPort;
            var host = _configService.SmtpHost;
            // The configured timeout is in seconds and SmtpClient.Timeout takes milliseconds, so a
            // setting of 30 becomes 30000.
            var timeout = _configService.SmtpTimeout * 1000;
            var useDefaultCredentials = _configService.SmtpUseDefaultCredentials;
            var username = _configService.SmtpUsername;
            var password = _configService.SmtpPassword;

            // No SMTP server is configured
            if (port <= 0)
            {
                return null;
            }

            // We have port, but no hostname
            if (host.IsNullOrWhiteSpace())
            {
                return null;
            }

            // We have port, hostname but no username, and no default credentials
            if (!useDefaultCredentials && username.IsNullOrWhiteSpace())
            {
                return null;
            }

            // Default credentials use the process's network identity and ignore the configured
            // username and password. Otherwise the username and password form a NetworkCredential,
            // and the password may be empty.
            ICredentialsByHost credentials = null;
            if (useDefaultCredentials)
            {
                credentials = CredentialCache.DefaultNetworkCredentials;
            }
            else
            {
                credentials = new NetworkCredential(username, password);
            }

            // Network delivery sends straight to the configured host rather than to a pickup
            // directory.
            return new SmtpClient
            {
                DeliveryMethod = SmtpDeliveryMethod.Network,
                EnableSsl = enableSsl,
                Port = port,
                Host = host,
                Timeout = timeout,
                UseDefaultCredentials = useDefaultCredentials,
                Credentials = credentials
            };
        }

        public void SendEmail(MailAddress From, string Subject, string Body, IEnumerable<MailAddress> To = null, IEnumerable<MailAddress> CC = null, IEnumerable<MailAddress> Bcc = null, IEnumerable<Attachment> Attachments = null)
        {
            // A null client is allowed inside using; disposal is skipped for it, and the check
            // below turns it into an exception.
            using (var client = GetSmtpClient())
            {
                if (client == null)
                {
                    throw new SmtpNotConfiguredException();
                }

                var mailMessage = new MailMessage();
                mailMessage.From = From;

                // Each recipient list is optional. A null list adds nothing, so a message can go
                // out with only Bcc recipients.
                if (To != null)
                {
                    foreach (var to in To)
                    {
                        _logger.Trace("Adding To: {0} <{1}>", to.DisplayName, to.Address);
                        mailMessage.To.Add(to);
                    }
                }

                if (CC != null)
                {
                    foreach (var cc in CC)
                    {
                        _logger.Trace("Adding CC: {0} <{1}>", cc.DisplayName, cc.Address);
                        mailMessage.CC.Add(cc);
                    }
                }

                if (Bcc != null)
                {
                    foreach (var bcc in Bcc)
                    {
                        _logger.Trace("Adding Bcc: {0} <{1}>", bcc.DisplayName, bcc.Address);
                        mailMessage.Bcc.Add(bcc);
                    }
                }

                // Ensure the subject doesn't terminate early due to a newline
                mailMessage.Subject = Regex.Replace(Subject, @"\t|\n|\r", "");

                // Before this line, the subject has every tab, CR and LF removed, so
                // "Daily\r\nReport" becomes "DailyReport". The body is passed through unchanged.
                mailMessage.Body = Body;

                if (Attachments != null)
                {
                    foreach (var attachment in Attachments)
                    {
                        _logger.Trace("Adding Attachment: {0}", attachment.Name);
                        mailMessage.Attachments.Add(attachment);
                    }
                }
                // Any exception from Send is logged as an error and the method returns normally,
                // so the caller is not told the mail failed. The success trace below runs only
                // when Send completes.
                try
                {
                    client.Send(mailMessage);
                }
                catch (System.Exception ex)
                {
                    _logger.Error(ex, "Error sending e-mail");
                    return;
                }
                _logger.Trace("Email correctly sent");
            }
        }
    }
}
