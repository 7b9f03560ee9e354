/*
 * Generic SignalR message: a Name plus an untyped Body payload.
 */
namespace Pelrarix.plugin.HelixServer.SignalR
{
    public class SignalRMessage
    {
        public object Body { get; set; }

        public string Name { get; set; }
    }
}
