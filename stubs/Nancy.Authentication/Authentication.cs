// Stand-in for Nancy's Forms and Basic authentication packages (not served): the members 008 calls.
// The interfaces are complete; the Forms cookie (writing it in LoginAndRedirect, clearing it in
// LogoutAndRedirect, reading it back on each request) is not written yet and throws.
using System;
using Nancy.Security;

namespace Nancy.Authentication.Basic
{
    /// <summary>Checks a user name and password sent with Basic authentication.</summary>
    public interface IUserValidator
    {
        IUserIdentity Validate(string username, string password);
    }
}

namespace Nancy.Authentication.Forms
{
    /// <summary>Finds the user whose identifier the Forms cookie holds.</summary>
    public interface IUserMapper
    {
        IUserIdentity GetUserFromIdentifier(Guid identifier, NancyContext context);
    }

    public static class ModuleExtensions
    {
        public static Response LoginAndRedirect(this INancyModule module, Guid userIdentifier, DateTime? cookieExpiry = null, string fallbackRedirectUrl = "/")
        {
            throw new NotImplementedException("Forms authentication cookie");
        }

        public static Response LogoutAndRedirect(this INancyModule module, string redirectUrl)
        {
            throw new NotImplementedException("Forms authentication cookie");
        }
    }
}
