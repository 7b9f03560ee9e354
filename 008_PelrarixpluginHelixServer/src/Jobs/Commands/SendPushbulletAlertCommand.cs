/*
 * Two alert commands with identical payloads: plate and item ids, a count, a subject and a body.
 * They differ only by type, so the command sent decides which handler runs.
 */
using Pelrarix.Core.Messaging.Commands;

namespace Pelrarix.plugin.HelixServer.Jobs.Commands
{
    public class SendPushbulletAlertCommand : Command
    {
        public int PlateId { get; set; }
        public int ItemId { get; set; }
        public int Count { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
    }

    public class SendEmailAlertCommand : Command
    {
        public int PlateId { get; set; }
        public int ItemId { get; set; }
        public int Count { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
    }
}
