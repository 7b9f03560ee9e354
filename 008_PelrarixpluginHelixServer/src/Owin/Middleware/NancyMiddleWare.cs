using global::Nancy.Bootstrapper;
using global::Nancy.Owin;
using Owin;
using Pelrarix.Common.Composition;

namespace Pelrarix.plugin.HelixServer.Owin.Middleware
{
    /// <summary>The REST API and the front end: Nancy, on the bootstrapper registered in the container.</summary>
    public class NancyMiddleWare : IOwinMiddleWare
    {
        private readonly IContainer _container;

        public NancyMiddleWare(IContainer container)
        {
            _container = container;
        }

        public int Order => 2;

        public void Attach(IAppBuilder appBuilder)
        {
            appBuilder.UseNancy(new NancyOptions { Bootstrapper = _container.Resolve<INancyBootstrapper>() });
        }
    }
}
