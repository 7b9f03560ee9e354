using System.IO;
using System.Threading.Tasks;
using Nancy;
using Nancy.Responses;

namespace Pelrarix.plugin.HelixServer.Frontend.Mappers
{
    /// <summary>The login page (/login): Frontend/login.html beside the plug-in.</summary>
    public class LoginPageMapper : IMapHttpRequestsToDisk
    {
        public Task<string> MapAsync(string resourceUrl, NancyContext Context)
        {
            return Task.FromResult(Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), "Frontend", "login.html"));
        }

        public bool CanHandle(string resourceUrl)
        {
            return resourceUrl == "/login";
        }

        public Task<Response> GetResponseAsync(string path, NancyContext Context)
        {
            return Task.FromResult<Response>(new StreamResponse(() => File.OpenRead(path), "text/html"));
        }
    }
}
