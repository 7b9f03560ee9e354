using Nancy;
using Nancy.Authentication.Basic;
using Nancy.Authentication.Forms;
using Nancy.Bootstrapper;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Nancy.Extensions.Pipelines
{
    /// <summary>Finds each request's user: Forms cookie, then Basic, then the API key header.</summary>
    public class AuthenticationPipeline : IRegisterNancyPipeline
    {
        private readonly IAuthenticationService _authenticationService;

        public AuthenticationPipeline(IAuthenticationService authenticationService)
        {
            _authenticationService = authenticationService;
        }

        public void Register(IPipelines pipelines)
        {
            FormsAuthentication.Enable(pipelines, new FormsAuthenticationConfiguration { UserMapper = _authenticationService });
            BasicAuthentication.Enable(pipelines, new BasicAuthenticationConfiguration(_authenticationService, "Helix6"));
            pipelines.BeforeRequest.AddItemToEndOfPipeline(async (context, ct) =>
            {
                await _authenticationService.IsAuthenticatedAsync(context).ConfigureAwait(false);
                return (Response)null;
            });
        }
    }
}
