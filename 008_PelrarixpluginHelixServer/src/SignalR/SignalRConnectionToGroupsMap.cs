/*
 * Keeps a process-wide record of the SignalR groups each connection id has joined, so the whole
 * list can be taken out when the connection is removed.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    public static class SignalRConnectionToGroupsMap
    {
        private static readonly ConcurrentDictionary<string, List<string>> Map = new ConcurrentDictionary<string, List<string>>();

        public static bool TryAddGroup(string connectionId, string groupName)
        {
            List<string> connections;
            // An unseen connection gets a new one-item list; if another thread adds the key first,
            // TryAdd returns false and this group is not recorded.
            if (!Map.TryGetValue(connectionId, out connections)) return Map.TryAdd(connectionId, new List<string> { groupName });
            // A repeated group name is ignored, yet the call still returns true.
            if (!connections.Contains(groupName)) connections.Add(groupName);
            return true;
        }

        public static bool TryRemoveConnection(string connectionId, out List<string> result)
        {
            return Map.TryRemove(connectionId, out result);
        }
    }
}
