/*
 * Plate storage contract over the shared async repository. Its queries cover partial plate numbers
 * and plates from one camera within a number of seconds, with or without an exit. It also finds
 * unsynced plates, prescribed plates and plates before a date, and counts plates per camera since
 * a reset. Bulk operations delete plates before a date and set a new status on matching plates by
 * plate number, time range and zone.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Plates
{
    public interface IPlateRepository : IBasicRepositoryAsync<Plate>
    {
        Task<List<Plate>> FindPartialPlatesAsync(string plate);

        Task<bool> ExistsAsync(int id);

        Task<List<Plate>> FindByPlateAndCameraIdInGivenTimeAsync(string plateNumber, int entranceCameraId, int maximumSeconds);
        Task<List<Plate>> FindPlatesNotSyncAsync();
        /// <summary>
        /// Because this parameter is params, callers can pass zero or more directions inline.
        /// Passing none gives an empty array, not null.
        /// </summary>
        Task<int> CountPlatesSinceByCameraAsync(DateTime lastReset, int cameraId, params VehicleDirection[] vehicleDirection);
        List<Plate> FindPrescribedPlates(int prescribedDays);
        Task<List<Plate>> UpdatePendingPlates(string plateNumber, DateTime from, DateTime until, int zoneId, VehicleStatus newStatus);

        Task<List<Plate>> FindPlatesBeforeAsync(DateTime limit);
        Task<Plate> FindPlateAtOrderByDate(int ammount);
        /// <summary>
        /// This returns an int, while FindPlatesBeforeAsync for a similar date limit returns the
        /// plate list itself.
        /// </summary>
        Task<int> DeletePlatesBeforeAsync(DateTime date);
        Task<List<Plate>> FindByPlateAndCameraIdAndNotExitInGivenTimeAsync(string plateNumber, int entranceCameraId, int maximumSeconds);
    }
}
