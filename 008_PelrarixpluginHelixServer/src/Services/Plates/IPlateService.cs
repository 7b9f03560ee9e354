/*
 * Declares the vehicle status and direction enums and the plate service contract. Besides add,
 * get, paging, existence and deletion, the service has one narrow update per concern. These cover
 * images, each alarm kind, status, speed, replication info, capturer, coordinates, cross time and
 * the exit flag. It also mirrors the plate repository's time-window, sync, count, prescription,
 * pending-status and date-based queries, and adds a total plate count.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Plates
{
    /// <summary>
    /// Values start at 0 and follow the declared order, from OK at 0 and Pending at 1 up to
    /// SanctionPending at 7. Inserting a member renumbers every member after it.
    /// </summary>
    public enum VehicleStatus
    {
        OK,
        Pending,
        Confirmed,
        Cancelled,
        Exported,
        Prescribed,
        NoAuth,
        SanctionPending
    }

    /// <summary>
    /// Unknown is declared first, so it is the default value 0 of VehicleDirection.
    /// </summary>
    public enum VehicleDirection
    {
        Unknown,
        GettingCloser,
        GettingFarther,
        Stopped,
    }

    public interface IPlateService
    {
        Task<Plate> AddAsync(Plate plate);
        Task<Plate> UpdateAsync(Plate plate);
        Task<PagingSpec<Plate>> PagedAsync(PagingSpec<Plate> arg);

        Task<Plate> GetAsync(int id);
        Task<bool> ExistsAsync(int propertyValue);

        Task<List<Plate>> FindByPlateAndCameraIdInGivenTimeAsync(string plateNumber, int entranceCameraId, int maximumSeconds);

        Task<List<Plate>> FindByPlateAndCameraIdAndNotExitInGivenTimeAsync(string plateNumber, int entranceCameraId, int maximumSeconds);


        Task UpdateImagesAsync(Plate plate);
        Task UpdateBlacklistAlarmAsync(Plate plate);

        Task UpdateSpeedAlarmAsync(Plate plate);

        Task UpdateKamikazeAlarmAsync(Plate plate);

        Task UpdateProwlingAlarmAsync(Plate plate);

        Task UpdateTimeInZoneAlarmAsync(Plate plate);

        Task UpdateStatusAsync(Plate plate);
        Task UpdateSpeedAsync(Plate plate);
        Task UpdateReplicationInfoAsync(Plate plate);
        Task<List<Plate>> FindPlatesNotSyncAsync();
        Task UpdateCapturerAsync(Plate plate);
        Task UpdateCoordsAsync(Plate plate);
        /// <summary>
        /// directions is params, so a caller can list any number of VehicleDirection values inline,
        /// or none at all.
        /// </summary>
        Task<int> CountPlatesSinceByCameraAsync(DateTime lastReset, int cameraId, params VehicleDirection[] directions);
        List<Plate> FindPrescribedPlates(int prescribedDays);
        /// <summary>
        /// status is the VehicleStatus to set on the matched plates. The repository method with the
        /// same signature names it newStatus.
        /// </summary>
        Task<List<Plate>> UpdatePendingPlates(string plateNumber, DateTime from, DateTime until, int zoneId, VehicleStatus status);
        Task DeletePlateAsync(int id);
        Task<int> GetTotalPlates();
        Task<int> DeletePlatesBeforeAsync(DateTime limit);
        Task<Plate> FindPlateAtOrderByDate(int mustDelete);
        Task UpdateCrossTimeAsync(Plate plate);
        Task UpdateHasExitAsync(Plate plateEntrance);
    }
}
