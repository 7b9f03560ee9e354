/*
 * Contract for starting and stopping the hosting server.
 */
namespace Pelrarix.plugin.HelixServer.Owin
{
    public interface IHostController
    {
        void StartServer();
        void StopServer();
    }
}
