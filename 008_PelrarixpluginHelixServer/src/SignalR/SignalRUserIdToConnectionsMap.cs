/*
 * Tracks the SignalR connection ids open for each user id in a static concurrent map. Connections
 * are added one at a time and can be removed singly or all at once for a user.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    public static class SignalRUserIdToConnectionsMap
    {
        private static readonly ConcurrentDictionary<int, List<string>> Map = new ConcurrentDictionary<int, List<string>>();

        public static bool TryAddConnection(int userId, string connectionId)
        {
            List<string> connections;
            // The first connection for a user creates its list; if another thread adds the user
            // first, TryAdd returns false and this connection is not stored.
            if (!Map.TryGetValue(userId, out connections)) return Map.TryAdd(userId, new List<string> { connectionId });
            // A connection already listed is not added twice, and the call still returns true.
            if (!connections.Contains(connectionId)) connections.Add(connectionId);
            return true;
        }

        public static bool TryRemoveSingleConnection(int userId, string connection)
        {
            List<string> connections;
            if (!Map.TryGetValue(userId, out connections)) return false;
            // An unknown user or connection returns false and leaves the map unchanged.
            if (!connections.Contains(connection)) return false;
            connections.Remove(connection);
            if (connections.Count == 0)
            {
                //remove this userid key from the dictionary as we have no connections available for this userid
                Map.TryRemove(userId, out connections);
            }
            return true;
        }

        public static bool TryRemoveAllConnections(int userId, out List<string> connections)
        {
            return Map.TryRemove(userId, out connections); //out value will be null if not found
        }
    }
}
