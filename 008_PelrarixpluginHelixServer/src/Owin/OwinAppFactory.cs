using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Owin.Hosting;
using Pelrarix.plugin.HelixServer.Owin.Middleware;

namespace Pelrarix.plugin.HelixServer.Owin
{
    /// <summary>Starts an OWIN application on HttpListener made of the middlewares, in their order.</summary>
    public class OwinAppFactory : IOwinAppFactory
    {
        private readonly IEnumerable<IOwinMiddleWare> _middleWares;

        public OwinAppFactory(IEnumerable<IOwinMiddleWare> middleWares)
        {
            _middleWares = middleWares;
        }

        public IDisposable CreateApp(List<string> urls)
        {
            var options = new StartOptions();
            urls.ForEach(options.Urls.Add);
            return WebApp.Start(options, app =>
            {
                foreach (var middleWare in _middleWares.OrderBy(m => m.Order))
                {
                    middleWare.Attach(app);
                }
            });
        }
    }
}
