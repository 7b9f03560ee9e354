using System;
using System.Linq;
using System.Threading.Tasks;
using Nancy.Security;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    /// <summary>The users of the web requests: by password (login, Basic), by Forms cookie, by API key header.</summary>
    public class AuthenticationService : IAuthenticationService
    {
        public const string ApiKeyHeader = "X-Api-Key";

        private readonly IUserService _userService;

        public AuthenticationService(IUserService userService)
        {
            _userService = userService;
        }

        public IUserIdentity Validate(string username, string password)
        {
            return ToIdentity(_userService.LoginUserAsync(username, password).GetAwaiter().GetResult());
        }

        public IUserIdentity GetUserFromIdentifier(Guid identifier, global::Nancy.NancyContext context)
        {
            return ToIdentity(_userService.FindUserAsync(identifier).GetAwaiter().GetResult());
        }

        /// <summary>Whether the request has a user: the one found already, else the one whose API key its header holds.</summary>
        public async Task<bool> IsAuthenticatedAsync(global::Nancy.NancyContext context)
        {
            var apiKey = context.Request.Headers[ApiKeyHeader].FirstOrDefault();
            if (context.CurrentUser == null && !string.IsNullOrWhiteSpace(apiKey))
            {
                context.CurrentUser = ToIdentity(await _userService.LoginByApiKeyAsync(apiKey).ConfigureAwait(false));
            }
            return context.CurrentUser != null;
        }

        private static Helix6User ToIdentity(User user)
        {
            return user == null ? null : new Helix6User { Id = user.Id, UserName = user.Username, Claims = user.Claims };
        }
    }
}
