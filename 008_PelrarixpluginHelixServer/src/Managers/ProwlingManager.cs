/*
 * Reacts to each newly added or renumbered plate by counting how often the same plate number was
 * read by the cameras of its zone within the zone's prowling window, and raises a prowling alarm
 * when that count reaches the zone's threshold. Both event handlers resolve the plate's zone and
 * funnel into one shared check. Whitelisted plates are skipped through IScheduleManager. When the
 * threshold is met, a ProwlingEvent is published, the plate's alarm flags are persisted, and a
 * change notification follows so listeners see the updated plate.
 */
using System;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Zones;
using PlateMapper=Pelrarix.plugin.HelixServer.Services.Plates.PlateMapper;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class ProwlingManager : IHandleAsync<PlateAddedEvent>, IHandleAsync<PlateNumberModifiedEvent>
    {
        private readonly IPlateService _plateService;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;
        private readonly IZoneService _zoneService;
        private readonly ICameraService _cameraService;
        private readonly IScheduleManager _scheduleManager;
        public ProwlingManager(IPlateService plateService, IScheduleManager scheduleManager, ICameraService cameraService, IZoneService zoneService, IEventAggregator eventAggregator, Logger logger)
        {
            _plateService = plateService;
            _zoneService = zoneService;
            _eventAggregator = eventAggregator;
            _cameraService = cameraService;
            _scheduleManager = scheduleManager;
            _logger = logger;
        }

        /// <summary>
        /// The zone is taken from the new plate, so a corrected number is judged against the new
        /// plate's zone.
        /// </summary>
        public async Task HandleAsync(PlateNumberModifiedEvent message)
        {
            var zone = _zoneService.Get(message.NewPlate.ZoneId);
            await DoHandle(message.NewPlate, zone).ConfigureAwait(false);
        }
       
        private async Task DoHandle(Plate plate, Zone zone)
        {
            // Passing a null zone makes the whitelist check resolve the plate's zone itself and
            // then also consult parent zones.
            var onWhitelist = await _scheduleManager.IsOnWhitelistAsync(plate, null).ConfigureAwait(false);
            if (!onWhitelist)
            {
                // Detection is off for the zone when the alarm flag is cleared or either the
                // window length or the required count is zero.
                if (!zone.ProwlingAlarm || zone.ProwlingMinutes == 0 || zone.ProwlingTimesDetected == 0)
                {
                    return;
                }

                // Sightings are summed over every camera of the zone, so reads of one plate spread
                // across several cameras add up toward the same threshold.
                var cameras = _cameraService.FindByZoneId(zone.Id);
                var times = 0;
                foreach (var camera in cameras)
                {
                    // The window is minutes times 60; for example, ProwlingMinutes 10 queries the
                    // last 600 units, the same unit SpeedManager passes as MaximumSeconds.
                    times += (await _plateService.FindByPlateAndCameraIdInGivenTimeAsync(plate.PlateNumber, camera.Id, (zone.ProwlingMinutes*60)).ConfigureAwait(false)).Count;
                }

                // Example: ProwlingTimesDetected 3 with two cameras returning 2 and 1 matches
                // gives times 3, which fires the alarm.
                if (times >= zone.ProwlingTimesDetected)
                {
                    _eventAggregator.PublishEvent(new ProwlingEvent(plate.Id, zone.Id, times));

                    // IsAlarm is the general alarm flag and ProwlingAlarm records the cause; both
                    // are set before the update call persists them.
                    plate.IsAlarm = true;
                    plate.ProwlingAlarm = true;
                    await _plateService.UpdateProwlingAlarmAsync(plate).ConfigureAwait(false);
                    // Published after the update so listeners that reload the plate see the stored
                    // alarm flags.
                    _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
                }
            }
        }

        public async Task HandleAsync(PlateAddedEvent message)
        {
            await DoHandle(message.Plate).ConfigureAwait(false);
        }

        /// <summary>
        /// Used for added plates, whose zone is looked up from the plate's own ZoneId.
        /// </summary>
        private async Task DoHandle(Plate plate)
        {
            var zone = _zoneService.Get(plate.ZoneId);
            await DoHandle(plate, zone).ConfigureAwait(false);
        }
    }
}
