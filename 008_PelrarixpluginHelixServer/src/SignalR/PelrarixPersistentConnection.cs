using Microsoft.AspNet.SignalR;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    /// <summary>The SignalR connection of the plug-in's clients (its login message is not handled yet).</summary>
    public class PelrarixPersistentConnection : PersistentConnection
    {
    }
}
