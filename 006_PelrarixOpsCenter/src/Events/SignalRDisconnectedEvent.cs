/*
 * Messaging event with no payload, marking that the SignalR connection was lost.
 */
using Pelrarix.Common.Messaging;

namespace Pelrarix.OpsCenter.Events
{
    public class SignalRDisconnectedEvent : IEvent
    {
        public SignalRDisconnectedEvent()
        {
        }
    }
}
