/*
 * Raises wrong-way alarms for newly added plates. HandleAsync skips whitelisted plates. DoHandle
 * then walks from the plate's zone through its parents and publishes a KamikazeEvent for each zone
 * with KamikazeAlarm set, when the read's direction is known, not stopped, and differs from the
 * camera's expected direction. If any zone fired, the plate is flagged and saved, and one change
 * event is published.
 */
using System.Threading.Tasks;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Zones;
using NLog;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class KamikazeManager : IHandleAsync<PlateAddedEvent>
    {
        private readonly Logger _logger;
        private readonly IPlateService _plateService;
        private readonly IScheduleManager _scheduleManager;
        private readonly IZoneService _zoneService;
        private readonly ICameraService _cameraService;
        private readonly IEventAggregator _eventAggregator;

        public KamikazeManager(IPlateService plateService, IScheduleManager scheduleManager, IEventAggregator eventAggregator,
            IZoneService zoneService, ICameraService cameraService, Logger logger)
        {
            _plateService = plateService;
            _zoneService = zoneService;
            _eventAggregator = eventAggregator;
            _scheduleManager = scheduleManager;
            _cameraService = cameraService;
            _logger = logger;
        }

        private async Task DoHandle(Plate plate)
        {
            var zone = _zoneService.Get(plate.ZoneId);
            var isKamikaze = false;
            // The camera is looked up once, before the walk, because its expected direction is the
            // same for every zone.
            var camera = _cameraService.Get(plate.CameraId);

            while (zone != null)
            {
                // Only the KamikazeAlarm flag depends on the zone, so a wrong-way read fires one
                // event per flagged zone in the chain; for example, a flagged child and a flagged
                // root give two events.
                if (zone.KamikazeAlarm && plate.Direction != VehicleDirection.Unknown && plate.Direction != VehicleDirection.Stopped)
                {
                    // A camera whose expected direction is Unknown never triggers the alarm.
                    if (camera.ExpectedDirection != VehicleDirection.Unknown && plate.Direction != camera.ExpectedDirection)
                    {
                        isKamikaze = true;
                        _eventAggregator.PublishEvent(new KamikazeEvent(plate.Id, zone.Id));
                    }
                }
                if (zone.ParentZoneId != 0)
                    zone = _zoneService.Get(zone.ParentZoneId);
                else
                    zone = null;
            }
            if (isKamikaze)
            {
                plate.IsAlarm = true;
                plate.KamikazeAlarm = true;
                await _plateService.UpdateKamikazeAlarmAsync(plate).ConfigureAwait(false);
                _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
            }
        }

        public async Task HandleAsync(PlateAddedEvent message)
        {
            try
            {
                var plate = message.Plate;
                bool whiteListed = await _scheduleManager.IsOnWhitelistAsync(plate, null).ConfigureAwait(false);
                if (whiteListed)
                    return;
                await DoHandle(message.Plate).ConfigureAwait(false);
            }
            catch (ModelNotFoundException modelNotFoundException)
            {
                // A ModelNotFoundException raised during the whitelist check or DoHandle ends
                // processing of this plate and is logged; other exceptions propagate.
                _logger.Error("Error processing plate.", modelNotFoundException);
            }
        }
    }
}
