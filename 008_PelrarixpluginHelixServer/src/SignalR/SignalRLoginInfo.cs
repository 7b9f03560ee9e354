/*
 * Typed login message whose Body, hiding the base Body, holds an API key.
 */
namespace Pelrarix.plugin.HelixServer.SignalR
{
    public class SignalRLoginInfo: SignalRMessage
    {
        public LoginInfo Body { get; set; }
    }

    public class LoginInfo
    {
        public string ApiKey { get; set; }
    }
}
