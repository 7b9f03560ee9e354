using Pelrarix.Common.Messaging;

namespace Pelrarix.OpsCenter.Events
{
    public class LoginCredentialChanged : IEvent
    {
        public LoginCredentials LoginCredentials { get; private set; }

        public LoginCredentialChanged(LoginCredentials loginCredentials)
        {
            this.LoginCredentials = loginCredentials;
        }
    }
}
