// Stand-in for Nancy's Forms and Basic authentication packages (not served): the members 008 calls.
// Forms: a cookie holding the user's identifier, written at login, emptied at logout and read back on each
// request through the IUserMapper. Basic: the Authorization header's user name and password, checked by the
// IUserValidator; a 401 answer carries the Basic challenge.
using System;
using System.Text;
using Nancy.Bootstrapper;
using Nancy.Cookies;
using Nancy.Extensions;
using Nancy.Security;

namespace Nancy.Authentication.Basic
{
    /// <summary>Checks a user name and password sent with Basic authentication.</summary>
    public interface IUserValidator
    {
        IUserIdentity Validate(string username, string password);
    }

    public class BasicAuthenticationConfiguration
    {
        public BasicAuthenticationConfiguration(IUserValidator userValidator, string realm)
        {
            UserValidator = userValidator;
            Realm = realm;
        }

        public IUserValidator UserValidator { get; private set; }
        public string Realm { get; private set; }
    }

    public static class BasicAuthentication
    {
        public static void Enable(IPipelines pipelines, BasicAuthenticationConfiguration configuration)
        {
            pipelines.BeforeRequest.AddItemToEndOfPipeline(context =>
            {
                var header = context.Request.Headers.Authorization;
                if (context.CurrentUser == null && header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase))
                {
                    var credentials = Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6).Trim())).Split(new[] { ':' }, 2);
                    if (credentials.Length == 2)
                    {
                        context.CurrentUser = configuration.UserValidator.Validate(credentials[0], credentials[1]);
                    }
                }
                return null;
            });
            pipelines.AfterRequest.AddItemToEndOfPipeline(context =>
            {
                if (context.Response.StatusCode == HttpStatusCode.Unauthorized)
                {
                    context.Response.Headers["WWW-Authenticate"] = "Basic realm=\"" + configuration.Realm + "\"";
                }
            });
        }
    }
}

namespace Nancy.Authentication.Forms
{
    /// <summary>Finds the user whose identifier the Forms cookie holds.</summary>
    public interface IUserMapper
    {
        IUserIdentity GetUserFromIdentifier(Guid identifier, NancyContext context);
    }

    public class FormsAuthenticationConfiguration
    {
        public IUserMapper UserMapper { get; set; }
    }

    public static class FormsAuthentication
    {
        public const string CookieName = "_ncfa";

        /// <summary>Each request's user is the one whose identifier its cookie holds (none for an empty identifier).</summary>
        public static void Enable(IPipelines pipelines, FormsAuthenticationConfiguration configuration)
        {
            pipelines.BeforeRequest.AddItemToEndOfPipeline(context =>
            {
                string value;
                Guid identifier;
                if (context.Request.Cookies.TryGetValue(CookieName, out value) && Guid.TryParse(value, out identifier) && identifier != Guid.Empty)
                {
                    context.CurrentUser = configuration.UserMapper.GetUserFromIdentifier(identifier, context);
                }
                return null;
            });
        }
    }

    public static class ModuleExtensions
    {
        /// <summary>Redirects with the cookie holding the identifier (a session cookie when no expiry is given).</summary>
        public static Response LoginAndRedirect(this INancyModule module, Guid userIdentifier, DateTime? cookieExpiry = null, string fallbackRedirectUrl = "/")
        {
            return module.Context.GetRedirect(fallbackRedirectUrl)
                .WithCookie(new NancyCookie(FormsAuthentication.CookieName, userIdentifier.ToString(), true, false, cookieExpiry));
        }

        /// <summary>Redirects with the cookie emptied and expired.</summary>
        public static Response LogoutAndRedirect(this INancyModule module, string redirectUrl)
        {
            return module.Context.GetRedirect(redirectUrl)
                .WithCookie(new NancyCookie(FormsAuthentication.CookieName, string.Empty, true, false, DateTime.UtcNow.AddDays(-1)));
        }
    }
}
