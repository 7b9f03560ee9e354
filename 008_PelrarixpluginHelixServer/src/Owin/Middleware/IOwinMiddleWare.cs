/*
 * Middleware that attaches itself to an OWIN app builder and exposes an integer Order.
 */
using Owin;

namespace Pelrarix.plugin.HelixServer.Owin.Middleware
{
    public interface IOwinMiddleWare
    {
        int Order { get; }
        void Attach(IAppBuilder appBuilder);
    }
}
