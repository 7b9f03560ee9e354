using Pelrarix.Common.Messaging;

namespace Pelrarix.OpsCenter.Events
{
    public class ValidLoginCredentialEvent : IEvent
    {
        public ValidLoginCredentialEvent()
        {
        }
    }
}
