/*
 * Turns a config-style module into an SMTP test action. Reading it returns a blank form, and
 * saving it sends a test email through the mail service to the submitted address, using the stored
 * SMTP username as sender. Nothing from the resource is stored.
 */
using System;
using System.Collections.Generic;
using FluentValidation;
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Mailing;
using System.Net.Mail;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.REST.Validation;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class SMTPTestConfigModule : PelrarixConfigModule<SMTPTestResource>
    {
        private readonly IHelixConfigService _configService;
        private readonly IMailService _mailService;

        public SMTPTestConfigModule(IHelixConfigService configService, IMailService mailService, EmailValidator emailValidator, IAuditService auditService) : base(configService, auditService)
        {
            _configService = configService;
            _mailService = mailService;

            SharedValidator.RuleFor(s => s.SmtpTestEmail).SetValidator(emailValidator);
        }

        /// <summary>
        /// Returns a fixed blank resource with Id 1, since no test address is ever kept.
        /// </summary>
        protected override SMTPTestResource GetConfig()
        {
            return new SMTPTestResource { Id = 1, SmtpTestEmail = "" };
        }

        /// <summary>
        /// Does not save anything; the submitted address is used only once, as the recipient of the
        /// test message.
        /// </summary>
        protected override void SaveConfig(SMTPTestResource resource)
        {
            // The sender is the configured SMTP username with display name "Helix6"; MailAddress
            // throws if that username is not a well-formed address.
            MailAddress fromAddress = new MailAddress(_configService.SmtpUsername, "Helix6");
            List<MailAddress> lUsers = new List<MailAddress>();
            // The recipient's display name is the address itself.
            lUsers.Add(new MailAddress(resource.SmtpTestEmail, resource.SmtpTestEmail));
            string subject = String.Format("[Helix6] SMTP test");
            // The timestamp uses the server's local time in day/month/year 24-hour form.
            string body = String.Format("Testing Helix6 email (SMTP) configuration at {0}.", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
            // Notify Users
            _mailService.SendEmail(fromAddress, subject, body, lUsers, null, null, null);
        }
    }

    public class SMTPTestResource : RestResource
    {
        public string SmtpTestEmail { get; set; }
    }
}
