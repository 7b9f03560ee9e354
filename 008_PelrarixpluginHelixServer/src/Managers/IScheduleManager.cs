/*
 * Asynchronous checks of a plate's vehicle status and whitelist membership. Both can optionally
 * take a zone, which defaults to null.
 */
using System.Threading.Tasks;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public interface IScheduleManager
    {
        Task<VehicleStatus> CheckStatusAsync(Plate plate, Zone zone = null);
        Task<bool> IsOnWhitelistAsync(Plate plate, Zone zone = null);
    }
}
