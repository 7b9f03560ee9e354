using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR;
using Pelrarix.Common.Serializer;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    /// <summary>
    /// The SignalR connection of the plug-in's clients. A client logs in with a message whose body holds a user's API key;
    /// its connection then joins the groups of the zones and of the lists that the user may see (all of them for an admin).
    /// </summary>
    public class PelrarixPersistentConnection : PersistentConnection
    {
        private readonly IUserService _userService;
        private readonly IZoneService _zoneService;
        private readonly IPlateListService _plateListService;

        public PelrarixPersistentConnection(IUserService userService, IZoneService zoneService, IPlateListService plateListService)
        {
            _userService = userService;
            _zoneService = zoneService;
            _plateListService = plateListService;
        }

        protected override async Task OnReceived(IRequest request, string connectionId, string data)
        {
            var apiKey = data.Deserialize<SignalRLoginInfo>()?.Body?.ApiKey;
            var user = apiKey == null ? null : await _userService.LoginByApiKeyAsync(apiKey).ConfigureAwait(false);
            if (user == null || !SignalRConnectionToUserId.TrySetId(connectionId, user.Id))
                return;
            SignalRUserIdToConnectionsMap.TryAddConnection(user.Id, connectionId);

            var admin = user.Claims.Contains("Admin");
            var zones = admin ? _zoneService.All() : _zoneService.FindZonesWithUserId(user.Id);
            var lists = admin ? _plateListService.All() : _plateListService.FindByAllowedUser(user.Id);
            foreach (var group in zones.Select(z => z.Id.ToString()).Concat(lists.Select(l => "list:" + l.Id)))
            {
                SignalRConnectionToGroupsMap.TryAddGroup(connectionId, group);
                await Groups.Add(connectionId, group).ConfigureAwait(false);
            }
        }

        protected override Task OnDisconnected(IRequest request, string connectionId, bool stopCalled)
        {
            int userId;
            List<string> groups;
            if (SignalRConnectionToUserId.TryRemoveConnection(connectionId, out userId))
                SignalRUserIdToConnectionsMap.TryRemoveSingleConnection(userId, connectionId);
            SignalRConnectionToGroupsMap.TryRemoveConnection(connectionId, out groups);
            return base.OnDisconnected(request, connectionId, stopCalled);
        }
    }
}
