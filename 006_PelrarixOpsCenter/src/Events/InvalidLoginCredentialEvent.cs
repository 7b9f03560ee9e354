using Pelrarix.Common.Messaging;

namespace Pelrarix.OpsCenter.Events
{
    /// <summary>No usable credentials (Logout: none given) or the server refused them.</summary>
    public class InvalidLoginCredentialEvent : IEvent
    {
        public bool Logout { get; private set; }

        public InvalidLoginCredentialEvent(bool logout)
        {
            this.Logout = logout;
        }
    }
}
