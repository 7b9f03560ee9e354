/*
 * Empty command with no payload, scheduled every 180 minutes by Helix6TaskCreator.
 */
using Pelrarix.Core.Messaging.Commands;

namespace Pelrarix.plugin.HelixServer.Jobs.Commands
{
    public class DeleteOldPlatesCommand : Command
    {
    }
}
