/*
 * Broadcasts SignalR messages or alerts to a list of named groups. It also removes a list of user
 * ids from groups; every call returns a Task.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    public interface IBroadcastSignalRMessage
    {
        Task BroadcastMessage(SignalRMessage message, List<string> groups);
        Task BroadcastAlert(SignalRMessage message, List<string> groups);
        Task RemoveFromAllGroups(List<int> userIds);
    }
}
