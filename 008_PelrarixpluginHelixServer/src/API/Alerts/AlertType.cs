/*
 * Alert kinds with fixed integer values from 0 to 4.
 */
namespace Pelrarix.plugin.HelixServer.API.Alerts
{
	public enum AlertType
	{
		Blacklist = 0,
		Speed = 1,
		Prowling = 2,
		Kamikaze = 3,
		Timer = 4
	}
}
