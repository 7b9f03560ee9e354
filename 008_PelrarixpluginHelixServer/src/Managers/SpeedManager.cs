/*
 * Computes average section speed for plate reads and raises speed alarms against the zone limits.
 * A read with no speed is matched against sections whose exit camera took it: the latest read of
 * the same number at the section's entrance camera within the section's time limit gives the
 * travel time, and distance over time gives the speed, which is then saved. Any positive speed of
 * a non-whitelisted plate is compared with the limit of its zone and every ancestor zone, and each
 * exceeded limit publishes its own SpeedEvent. All errors are logged and swallowed, so a failing
 * lookup never reaches the event sender.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Sections;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class SpeedManager : IHandleAsync<PlateAddedEvent>, IHandleAsync<PlateNumberModifiedEvent>
    {
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;
        private readonly IPlateService _plateService;
        private readonly ISectionService _sectionService;
        private readonly IZoneService _zoneService;
        private readonly IScheduleManager _scheduleManager;
        public SpeedManager(IPlateService plateService, IScheduleManager scheduleManager, IZoneService zoneService, ISectionService sectionService, IEventAggregator eventAggregator, Logger logger)
        {
            _plateService = plateService;
            _zoneService = zoneService;
            _sectionService = sectionService;
            _eventAggregator = eventAggregator;
            _scheduleManager = scheduleManager;
            _logger = logger;
        }

        public async Task HandleAsync(PlateAddedEvent message)
        {
            await DoHandle(message.Plate).ConfigureAwait(false);
        }

        private async Task DoHandle(Plate plate)
        {
            try
            {
                // Only reads without a speed of their own are computed; a speed already supplied
                // by the camera is kept and goes straight to the limit check.
                if (plate.Speed <= 0)
                {
                    // The plate's camera is treated as the exit of each candidate section, so the
                    // entrance read must come from that section's EntranceCameraId.
                    var sections = _sectionService.FindByExitCameraId(plate.CameraId);
                    _logger.Debug("Readed plate {0} on CameraId {1} with speed {2}", plate.PlateNumber, plate.CameraId, plate.Speed);
                    var newSpeed = 0.0;
                    foreach (var section in sections)
                    {
                        _logger.Debug("Analizing section: {0}", section.Id);
                        var plates =
                            await
                                _plateService.FindByPlateAndCameraIdInGivenTimeAsync(plate.PlateNumber,
                                    section.EntranceCameraId,
                                    section.MaximumSeconds).ConfigureAwait(false);
                        // The most recent entrance read wins, which gives the shortest travel time
                        // when the plate passed the entrance several times within MaximumSeconds.
                        var entrancePlate = plates.OrderByDescending(p => p.TakenOn.ToUniversalTime()).FirstOrDefault();

                        if (entrancePlate != null)
                        {
                            var timeDiff = plate.TakenOn.ToUniversalTime() - entrancePlate.TakenOn.ToUniversalTime();
                            // Distance divided by milliseconds times 3600; for example, Distance
                            // 1000 over 36 seconds (36000 ms) gives 1000 / 36000 * 3600 = 100.
                            newSpeed = section.Distance/timeDiff.TotalMilliseconds*3600.0;
                            _logger.Debug("Found entrance plate: {0}", newSpeed);
                            // The first section with an entrance match decides the speed;
                            // remaining sections are not examined.
                            break;
                        }
                    }

                    // A speed stays 0 when no section had an entrance read, and nothing is written
                    // in that case.
                    if (newSpeed > 0)
                    {
                        plate.Speed = newSpeed;
                        await _plateService.UpdateSpeedAsync(plate).ConfigureAwait(false);
                        _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
                    }
                }
                // Whitelisted plates are never speed-alarmed, whether their speed was computed
                // here or supplied with the read.
                if (plate.Speed > 0 && !await _scheduleManager.IsOnWhitelistAsync(plate, null).ConfigureAwait(false))
                {
                    var zone = _zoneService.Get(plate.ZoneId);
                    var alarm = false;

                    while (zone != null)
                    {
                        // A limit of zero disables the check for that zone; reaching the limit
                        // exactly already counts as speeding.
                        if (zone.SpeedAlarm && zone.SpeedLimit > 0 && plate.Speed >= zone.SpeedLimit)
                        {
                            alarm = true;
                            // Each exceeding zone publishes its own event, so a plate over the
                            // limits of a zone and its parent yields two SpeedEvents but one alarm
                            // update.
                            _eventAggregator.PublishEvent(new SpeedEvent(plate.Id, zone.Id));
                        }

                        if (zone.ParentZoneId != 0)
                        {
                            // Unlike the schedule walk, the speed walk always climbs to the
                            // parent, with no inheritance flag.
                            zone = _zoneService.Get(zone.ParentZoneId);
                        }
                        else
                        {
                            zone = null;
                        }
                    }

                    if (alarm)
                    {
                        plate.IsAlarm = true;
                        // IsAlarm is the general flag and SpeedAlarm records the cause; both are
                        // stored by the update call.
                        plate.SpeedAlarm = true;
                        await _plateService.UpdateSpeedAlarmAsync(plate).ConfigureAwait(false);
                        _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
                    }
                }
            }
            catch (Exception e)
            {
                // Catching here keeps one failed calculation from breaking the caller; the plate
                // simply keeps whatever state was saved before the error.
                _logger.Error(e, "Error calculating avarage speed.");
            }
        }

        public async Task HandleAsync(PlateNumberModifiedEvent message)
        {
            await DoHandle(message.NewPlate).ConfigureAwait(false);
        }
    }
}
