using System.Collections.Generic;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    /// <summary>
    /// Sends messages to the clients of PelrarixPersistentConnection: to the connections of the given groups, or to all
    /// without groups. Users whose rights change leave all their groups until their clients log in again.
    /// </summary>
    public class BroadcastSignalRMessage : IBroadcastSignalRMessage, IHandleAsync<UsersRightsModifiedEvent>
    {
        private static IPersistentConnectionContext Context
        {
            get { return GlobalHost.ConnectionManager.GetConnectionContext<PelrarixPersistentConnection>(); }
        }

        public Task BroadcastMessage(SignalRMessage message, List<string> groups)
        {
            return groups == null ? Context.Connection.Broadcast(message) : Context.Groups.Send(groups, message);
        }

        public Task BroadcastAlert(SignalRMessage message, List<string> groups)
        {
            return BroadcastMessage(message, groups);
        }

        public async Task RemoveFromAllGroups(List<int> userIds)
        {
            foreach (var userId in userIds)
            {
                List<string> connections;
                if (!SignalRUserIdToConnectionsMap.TryRemoveAllConnections(userId, out connections))
                    continue;
                foreach (var connectionId in connections)
                {
                    int id;
                    List<string> groups;
                    SignalRConnectionToUserId.TryRemoveConnection(connectionId, out id);
                    if (!SignalRConnectionToGroupsMap.TryRemoveConnection(connectionId, out groups))
                        continue;
                    foreach (var group in groups)
                        await Context.Groups.Remove(connectionId, group).ConfigureAwait(false);
                }
            }
        }

        public Task HandleAsync(UsersRightsModifiedEvent message)
        {
            return RemoveFromAllGroups(message.UserIds);
        }
    }
}
