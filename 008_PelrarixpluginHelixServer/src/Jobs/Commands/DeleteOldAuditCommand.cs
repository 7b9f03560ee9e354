/*
 * Empty command with no payload, scheduled daily (1440 minutes) by Helix6TaskCreator.
 */
using Pelrarix.Core.Messaging.Commands;

namespace Pelrarix.plugin.HelixServer.Jobs.Commands
{
    public class DeleteOldAuditCommand : Command
    {
    }
}
