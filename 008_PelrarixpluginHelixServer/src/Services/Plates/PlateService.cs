/*
 * Stores and queries plate reads through IPlateRepository and adds a few rules to writes. AddAsync
 * and UpdateAsync upper-case the plate number and country. AddAsync records the read values as the
 * originals and clears the alarm state. UpdateAsync reloads the stored row and copies back the
 * fields a caller may not change. The many single-purpose Update methods each pass a fixed list of
 * field selectors to SetFieldsAsync rather than the whole plate, so callers set those fields on
 * the Plate before calling. Plate at the end is the model all of these methods pass around.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Plates
{
    public class PlateService : IPlateService
    {
        private readonly Logger _logger;
        
        private readonly IPlateRepository _plateRepository;

        private readonly IZoneService _zoneService;

        public PlateService( IPlateRepository plateRepository, IZoneService zoneService,  Logger logger )
        {
            _plateRepository = plateRepository;
            _zoneService = zoneService;
            _logger = logger;
        }

        /// <summary>
        /// ToUpper uses the current culture, so "ab12cd" becomes "AB12CD". A null Country or
        /// PlateNumber throws a NullReferenceException before anything is inserted.
        /// </summary>
        public async Task<Plate> AddAsync( Plate plate )
        {
            // Always use upper case
            plate.Country = plate.Country.ToUpper();
            plate.PlateNumber = plate.PlateNumber.ToUpper();

            // The originals are copied after upper-casing, so they hold the upper-cased first
            // read. UpdateAsync later copies them back from the stored row, so they keep this
            // value even after a corrected plate number is saved.
            plate.OriginalCountry = plate.Country;
            plate.OriginalPlateNumber = plate.PlateNumber;
            // A new plate starts with no alarm and an empty, not null, alarm list. The alarm
            // update methods below are what set these fields afterwards.
            plate.IsAlarm = false;
            plate.AlarmListIds = new List<int>();

            // The caller gets whatever Plate the repository returns from the insert.
            var added = await _plateRepository.InsertAsync( plate ).ConfigureAwait( false );

            return added;
        }

        public async Task<bool> ExistsAsync( int id )
        {
            return await _plateRepository.ExistsAsync( id ).ConfigureAwait( false );
        }

        public async Task<List<Plate>> FindByPlateAndCameraIdInGivenTimeAsync( string plateNumber, int entranceCameraId, int maximumSeconds )
        {

            return await  _plateRepository.FindByPlateAndCameraIdInGivenTimeAsync( plateNumber, entranceCameraId, maximumSeconds ).ConfigureAwait( false );
          
        }

        public async Task<List<Plate>> FindByPlateAndCameraIdAndNotExitInGivenTimeAsync( string plateNumber, int entranceCameraId, int maximumSeconds )
        {

            return await _plateRepository.FindByPlateAndCameraIdAndNotExitInGivenTimeAsync( plateNumber, entranceCameraId, maximumSeconds ).ConfigureAwait( false );
          
        }

        public async Task<List<Plate>> FindPartialPlatesAsync( string plateString )
        {
            return await _plateRepository.FindPartialPlatesAsync( plateString ).ConfigureAwait( false );
        }

        public async Task<Plate> GetAsync( int id )
        {
            // The cast sends the call to the GetAsync declared on IBasicRepositoryAsync<Plate>. If
            // the repository object does not implement that interface, the cast throws an
            // InvalidCastException.
            return await ( (IBasicRepositoryAsync<Plate>)_plateRepository).GetAsync( id ).ConfigureAwait( false );
        }

        public async Task<PagingSpec<Plate>> PagedAsync( PagingSpec<Plate> arg )
        {
            return await _plateRepository.GetPagedAsync( arg ).ConfigureAwait( false );
        }

        public async Task<Plate> UpdateAsync( Plate newPlate )
        {
            // The stored row is read first so that protected fields can be restored from it. A
            // null result makes the next line throw a NullReferenceException before anything is
            // written.
            var oldPlate = await ( (IBasicRepositoryAsync<Plate>)_plateRepository ).GetAsync( newPlate.Id ).ConfigureAwait( false );

            // CameraId and both originals always come from the stored row. A caller can therefore
            // change PlateNumber and Country, but these keep the values AddAsync stored.
            newPlate.CameraId = oldPlate.CameraId;
            newPlate.OriginalPlateNumber = oldPlate.OriginalPlateNumber;
            newPlate.OriginalCountry = oldPlate.OriginalCountry;

            // Always use upper case
            newPlate.PlateNumber = newPlate.PlateNumber.ToUpper();
            newPlate.Country = newPlate.Country.ToUpper();

            // Should not have TakenOn
            newPlate.TakenOn = oldPlate.TakenOn;

            // Should not have ZoneId
            newPlate.ZoneId = oldPlate.ZoneId;

            // Should not have ReplicationId
            newPlate.ReplicationId = oldPlate.ReplicationId;

            // ImagesUploaded is also kept from the stored row. In this class it is written by
            // UpdateReplicationInfoAsync, together with ReplicationId.
            newPlate.ImagesUploaded = oldPlate.ImagesUploaded;

            // Apart from the restored fields above, every field, including Status, Speed and the
            // alarm flags, is sent as the caller set it on newPlate.
            var plate = await _plateRepository.UpdateAsync( newPlate ).ConfigureAwait( false );

            return plate;
        }

        public async Task UpdateReplicationInfoAsync( Plate newPlate )
        {
            // Only the two replication fields named here are passed to the repository, so a sync
            // process can mark a plate without taking part in the full-update rules of
            // UpdateAsync.
            await _plateRepository.SetFieldsAsync( newPlate,
                plate => plate.ReplicationId,
                plate => plate.ImagesUploaded
                ).ConfigureAwait( false );
        }

        public async Task UpdateStatusAsync( Plate newPlate )
        {
            await _plateRepository.SetFieldsAsync( newPlate,
                plate => plate.Status
                ).ConfigureAwait( false );
        }

       
        public async Task UpdateSpeedAsync( Plate newPlate )
        {
            await _plateRepository.SetFieldsAsync( newPlate,
                plate => plate.Speed
                ).ConfigureAwait( false );
        }

        /// <summary>
        /// The image ids are written without touching the lazy-loaded OcrImage and EnvImages
        /// properties.
        /// </summary>
        public async Task UpdateImagesAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                p => p.OcrImageId,
                                p => p.EnvImageIds
                ).ConfigureAwait( false );
        }

        /// <summary>
        /// All three alarm fields go in one call, so IsAlarm and the list of matched alarm lists
        /// are stored together.
        /// </summary>
        public async Task UpdateBlacklistAlarmAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                p => p.IsAlarm,
                                p => p.BlacklistAlarm,
                                p => p.AlarmListIds
                ).ConfigureAwait( false );

        }

        public async Task UpdateCapturerAsync(Plate plate)
        {
            await _plateRepository.SetFieldsAsync(plate,
                                p => p.CapturerType,
                                p => p.CapturerId
                ).ConfigureAwait(false);

        }

        public async Task UpdateCoordsAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                p => p.Latitude,
                                p => p.Longitude
                ).ConfigureAwait( false );

        }

        public async Task<List<Plate>> FindPlatesNotSyncAsync()
        {
            return await _plateRepository.FindPlatesNotSyncAsync().ConfigureAwait( false ); ;
        }

        /// <summary>
        /// With params, callers may pass no direction, one direction or several. With none, the
        /// repository receives an empty array, not null.
        /// </summary>
        public async Task<int> CountPlatesSinceByCameraAsync( DateTime lastReset, int cameraId, params VehicleDirection[] vehicleDirection )
        {
            return await _plateRepository.CountPlatesSinceByCameraAsync( lastReset, cameraId, vehicleDirection ).ConfigureAwait( false );
        }

        /// <summary>
        /// This is the one synchronous member of the class: the repository list is returned
        /// directly, without await.
        /// </summary>
        public List<Plate> FindPrescribedPlates( int prescribedDays )
        {
            return _plateRepository.FindPrescribedPlates( prescribedDays );
        }

        /// <summary>
        /// The plate number, the time window, the zone and the new status are handed on unchanged.
        /// The plates the repository returns are passed back to the caller.
        /// </summary>
        public async Task<List<Plate>> UpdatePendingPlates( string plateNumber, DateTime from, DateTime until, int zoneId, VehicleStatus newStatus )
        {
            return await _plateRepository.UpdatePendingPlates( plateNumber, from, until, zoneId, newStatus ).ConfigureAwait( false );
        }

        public async Task DeletePlateAsync( int id )
        {
            await _plateRepository.DeleteAsync( id ).ConfigureAwait( false );
        }

        /// <summary>
        /// Each alarm updater writes IsAlarm together with its own flag. For a speed alarm, for
        /// example, the caller sets both IsAlarm and SpeedAlarm to true and both are stored in one
        /// call.
        /// </summary>
        public async Task UpdateSpeedAlarmAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                    p => p.IsAlarm,
                                    p => p.SpeedAlarm )
                                  .ConfigureAwait( false );
        }

        public async Task UpdateKamikazeAlarmAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                    p => p.IsAlarm,
                                    p => p.KamikazeAlarm )
                                  .ConfigureAwait( false );
        }

        public async Task UpdateProwlingAlarmAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                    p => p.IsAlarm,
                                    p => p.ProwlingAlarm )
                                  .ConfigureAwait( false );
        }

        public async Task UpdateTimeInZoneAlarmAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate,
                                    p => p.IsAlarm,
                                    p => p.TimeInZoneAlarm )
                                  .ConfigureAwait( false );
        }

        public async Task<int> GetTotalPlates()
        {
            return await _plateRepository.CountAsync().ConfigureAwait( false );
        }

        /// <summary>
        /// The returned number is the count the repository reports for plates older than limit.
        /// </summary>
        public async Task<int> DeletePlatesBeforeAsync( DateTime limit )
        {
            return await _plateRepository.DeletePlatesBeforeAsync( limit ).ConfigureAwait( false );
        }

        /// <summary>
        /// elementAt is passed on as a position in date order, and the plate the repository finds
        /// there is returned.
        /// </summary>
        public async Task<Plate> FindPlateAtOrderByDate( int elementAt )
        {
            return await _plateRepository.FindPlateAtOrderByDate( elementAt ).ConfigureAwait( false );
        }

        /// <summary>
        /// Only CrossTime is written, so other fields on the passed plate are not part of this
        /// call.
        /// </summary>
        public async Task UpdateCrossTimeAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate, p => p.CrossTime ).ConfigureAwait( false );
        }

        /// <summary>
        /// Only HasExit is written, so callers set it on the plate before calling.
        /// </summary>
        public async Task UpdateHasExitAsync( Plate plate )
        {
            await _plateRepository.SetFieldsAsync( plate, p => p.HasExit ).ConfigureAwait( false );
        }
    }


    /// <summary>
    /// A stored plate read. PlateNumber and Country can be corrected through UpdateAsync, while the
    /// Original fields, CameraId, TakenOn, ZoneId and ReplicationId keep their stored values.
    /// </summary>
    public class Plate : ModelBase
    {
        
        public int CameraId { get; set; }

        // Cache the zone Id of the plate
        public int ZoneId { get; set; }

        public double? Latitude { get; set; }

        public double? Longitude { get; set; }

        public string PlateNumber { get; set; }

        public string OriginalPlateNumber { get; set; }

        public string Country { get; set; }

        public string OriginalCountry { get; set; }

        /// <summary>
        /// UpdateAsync never changes this value once it is stored. PlateMapper turns it into
        /// milliseconds, both as given and after ToLocalTime.
        /// </summary>
        public DateTime TakenOn { get; set; }

        public VehicleStatus Status { get; set; }

        /// <summary>
        /// PlateMapper casts this by number to TypeVehicleDirection.
        /// </summary>
        public VehicleDirection Direction { get; set; }

        public double Speed { get; set; }

        public int Confidence { get; set; }

        public int OcrImageId { get; set; }

        /// <summary>
        /// This loads alongside OcrImageId. UpdateImagesAsync writes only the id.
        /// </summary>
        public Marr.Data.LazyLoaded<Images.Image> OcrImage { get; set; }

        public List<int> EnvImageIds { get; set; }

        public Marr.Data.LazyLoaded<List<Images.Image>> EnvImages { get; set; }

        public double AvgDigitsHeight { get; set; }

        public int MultiplateRate { get; set; }

        public double ProcessingTimeOCR { get; set; }

        public bool Signaled { get; set; }

        public string CapturerId { get; set; }

        public string CapturerType { get; set; }

        public bool IsAlarm { get; set; }

        public bool KamikazeAlarm { get; set; }

        public bool SpeedAlarm { get; set; }

        public bool ProwlingAlarm { get; set; }

        public bool TimeInZoneAlarm { get; set; }

        public bool BlacklistAlarm { get; set; }

        /// <summary>
        /// AddAsync sets this to an empty list, and UpdateBlacklistAlarmAsync writes it together
        /// with IsAlarm and BlacklistAlarm.
        /// </summary>
        public List<int> AlarmListIds { get; set; }

        public string VehicleMaker { get; set; }

        public string VehicleModel { get; set; }

        public string VehicleColor { get; set; }

        public int ReplicationId { get; set; }

        public bool ImagesUploaded { get; set; }

        public double CrossTime { get; set; }

        public bool HasExit { get; set; }

        /// <summary>
        /// List properties start null here. AddAsync fills only AlarmListIds, so EnvImageIds stays
        /// null until a caller sets it.
        /// </summary>
        public Plate()
        {
        }
    }
}
