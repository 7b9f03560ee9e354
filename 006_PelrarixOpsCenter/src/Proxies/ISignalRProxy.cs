/*
 * Contract for a SignalR proxy whose Connect reports success as a bool.
 */
namespace Pelrarix.OpsCenter.Proxies
{
    public interface ISignalRProxy
    {
        bool Connect();
    }
}
