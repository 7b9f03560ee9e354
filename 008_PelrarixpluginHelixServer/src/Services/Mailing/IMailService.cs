/*
 * Sends one email from a sender with a subject and body. The To, CC, Bcc and Attachments
 * collections are optional and are null when left out.
 */
using System.Collections.Generic;
using System.Net.Mail;

namespace Pelrarix.plugin.HelixServer.Services.Mailing
{
    public interface IMailService
    {
        void SendEmail(MailAddress From, string Subject, string Body, IEnumerable<MailAddress> To = null, IEnumerable<MailAddress> CC = null, IEnumerable<MailAddress> Bcc = null, IEnumerable<Attachment> Attachments = null);
    }
}
