using System.Collections.Generic;
using System.Linq;
using Nancy;
using Pelrarix.plugin.HelixServer.Frontend.Mappers;

namespace Pelrarix.plugin.HelixServer.Frontend
{
    /// <summary>Serves the GET requests that a front-end mapper handles.</summary>
    public class FrontendModule : NancyModule
    {
        public FrontendModule(IEnumerable<IMapHttpRequestsToDisk> mappers)
        {
            Get["/{resource*}", true] = async (x, ct) =>
            {
                var mapper = mappers.FirstOrDefault(m => m.CanHandle(Request.Path));
                if (mapper == null)
                {
                    return HttpStatusCode.NotFound;
                }
                return await mapper.GetResponseAsync(await mapper.MapAsync(Request.Path, Context).ConfigureAwait(false), Context).ConfigureAwait(false);
            };
        }
    }
}
