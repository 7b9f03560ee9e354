using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Common.Composition;
using Pelrarix.plugin.HelixServer.SignalR;

namespace HelixServer.Api.Tests
{
    /// <summary>Test double: a broadcaster that sends nothing, registered only while the plug-in has none of its own.</summary>
    public class NoBroadcast : IBroadcastSignalRMessage
    {
        public static void RegisterUnlessImplemented(IContainer container)
        {
            if (!container.IsTypeRegistered(typeof(IBroadcastSignalRMessage))) container.Register<IBroadcastSignalRMessage>(new NoBroadcast());
        }

        public Task BroadcastMessage(SignalRMessage message, List<string> groups) => Task.FromResult(0);
        public Task BroadcastAlert(SignalRMessage message, List<string> groups) => Task.FromResult(0);
        public Task RemoveFromAllGroups(List<int> userIds) => Task.FromResult(0);
    }
}
