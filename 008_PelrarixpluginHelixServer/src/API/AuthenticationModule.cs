/*
 * Handles form login and logout for the web UI. The constructor binds POST /login and GET /logout
 * to async handlers. Login checks the credentials through the user service and issues a Nancy
 * forms-auth cookie; logout ends the service-side session and clears that cookie. Both paths write
 * an audit event and redirect under the configured base URL.
 */
using System;
using System.Threading.Tasks;
using Nancy;
using Nancy.Authentication.Forms;
using Nancy.Extensions;
using Nancy.ModelBinding;
using Pelrarix.plugin.HelixServer.API.Users;
using Pelrarix.plugin.HelixServer.Nancy;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.Common.EnsureThat;
using Nancy.Security;
using Pelrarix.Core.Configuration;

namespace Pelrarix.plugin.HelixServer.API
{
  public class AuthenticationModule : NancyModule
  {
    private readonly IUserService _userService;
    private readonly IConfigFileProvider _configFileProvider;
    private readonly IAuditService _auditService;

    public AuthenticationModule(
      IUserService userService,
      IConfigFileProvider configFileProvider,
      IAuditService auditService)
    {
      _userService = userService;
      _configFileProvider = configFileProvider;
      _auditService = auditService;

      // The request is bound to a UserResource, but the login handler reads only Username,
      // Password and RememberMe from it.
      Post["/login", runAsync: true] = async (x, token) => await LoginAsync(this.Bind<UserResource>()).ConfigureAwait(false);
      Get["/logout", runAsync: true] = async (x, token) => await Logout().ConfigureAwait(false);
    }

    private async Task<Response> LoginAsync(UserResource resource)
    {
      Ensure.That(resource.Username, () => resource.Username).IsNotNullOrWhiteSpace();
      Ensure.That(resource.Password, () => resource.Password).IsNotNullOrWhiteSpace();

      var user = await _userService.LoginUserAsync(resource.Username, resource.Password).ConfigureAwait(false);

      // A failed attempt is audited with the username and RememberMe flag, then sent back to the
      // login page with the caller's returnUrl kept and error=unknown added.
      if (user == null)
      {
        _auditService.AddEvent(Context, resource.Username + ", " + resource.RememberMe.ToString(), "LoginAsync", MethodResult.NoAuth);
        var returnUrl = "~/login?returnUrl=" + (string)Request.Query.returnUrl;
        returnUrl += "&error=unknown";
        return Context.GetRedirect(returnUrl);
      }


      _auditService.AddEvent(Context, resource.Username + ", " + resource.RememberMe.ToString(), "LoginAsync", MethodResult.OK);

      DateTime? cookieExpiry = null;

      // RememberMe gives a cookie that expires seven days from now in UTC; otherwise no expiry is
      // passed.
      if (resource.RememberMe)
      {
        cookieExpiry = DateTime.UtcNow.AddDays(7);
      }
      return this.LoginAndRedirect(user.Cookie, cookieExpiry, _configFileProvider.Helix6BaseUrl + "/");
    }

    private async Task<Response> Logout()
    {
      // The audit is written before the user is looked up, so it is recorded even for anonymous
      // callers.
      _auditService.AddEvent(Context, null, "Logout", MethodResult.OK);

      var user = Context?.CurrentUser as Helix6User;

      // Only a current user of type Helix6User has its service session ended; the cookie is
      // cleared and the redirect issued either way.
      if (user != null)
      {
        await _userService.LogoutAsync(user.Id).ConfigureAwait(false);
      }

      return this.LogoutAndRedirect(_configFileProvider.Helix6BaseUrl + "/");
    }
  }
}
