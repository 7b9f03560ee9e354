using Microsoft.AspNet.SignalR;
using Owin;
using Pelrarix.Common.Composition;
using Pelrarix.plugin.HelixServer.SignalR;

namespace Pelrarix.plugin.HelixServer.Owin.Middleware
{
    /// <summary>The SignalR clients' connection on /signalr, built by the container.</summary>
    public class SignalRMiddleWare : IOwinMiddleWare
    {
        private readonly IContainer _container;

        public SignalRMiddleWare(IContainer container)
        {
            _container = container;
        }

        public int Order => 1;

        public void Attach(IAppBuilder appBuilder)
        {
            SignalrDependencyResolver.Register(_container);
            appBuilder.MapSignalR("/signalr", typeof(PelrarixPersistentConnection), new ConnectionConfiguration());
        }
    }
}
