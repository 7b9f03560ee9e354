/*
 * Holds one user id per SignalR connection id in a static concurrent map.
 */
using System.Collections.Concurrent;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    public static class SignalRConnectionToUserId
    {
        private static readonly ConcurrentDictionary<string, int> Map = new ConcurrentDictionary<string, int>();

        public static bool TrySetId(string connectionId, int id)
        {
            int existingId;
            // An id is set only once per connection: TrySetId("a", 5) then TrySetId("a", 7)
            // returns false and leaves 5 stored.
            if (Map.TryGetValue(connectionId, out existingId)) return false;
            return Map.TryAdd(connectionId, id);
        }

        public static bool TryRemoveConnection(string connectionId, out int userId)
        {
            return Map.TryRemove(connectionId, out userId);
        }
    }
}
