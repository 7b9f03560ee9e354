/*
 * Messaging event with no payload, marking that the SignalR connection was established.
 */
using Pelrarix.Common.Messaging;

namespace Pelrarix.OpsCenter.Events
{
    public class SignalRConnectedEvent : IEvent
    {
        public SignalRConnectedEvent()
        {
        }
    }
}
