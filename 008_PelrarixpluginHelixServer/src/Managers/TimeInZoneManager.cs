/*
 * Tracks which plates are inside each aforo that has TimeInZoneAlarm set, and raises an alarm for
 * any plate that stays too long. Plate-added events add or remove plates in a per-aforo cache,
 * based on whether the camera is an entrance or exit camera and on the vehicle's direction. A
 * periodic command scans that cache for entries older than the aforo's limit. For each one it
 * publishes a TimeInZoneEvent, drops the entry, flags the stored plate as an alarm and publishes
 * the plate change. A saved-config event refreshes the plate-distance tolerance used when removing
 * plates.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Services.Aforos;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class TimeInZoneManager : IExecute<CheckTimeInZoneCommand>, IHandleAsync<PlateAddedEvent>, IHandle<HelixConfigSavedEvent>
    {

        private readonly IAforoService _aforoService;
        private readonly ICameraService _cameraService;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;
        private readonly IPlateService _plateService;
        /// <summary>
        /// Keyed by aforo Id as a string; each value maps a plate number to the sighting that put
        /// it in the aforo.
        /// </summary>
        private readonly ICached<ConcurrentDictionary<string, DictItem>> _platesInAforoCache;
        private readonly IScheduleManager _scheduleManager;
        /// <summary>
        /// Plate-match tolerance for removals; 0 means exact key match only. Read from config here
        /// and refreshed by Handle.
        /// </summary>
        private int _distance;
        private readonly IHelixConfigService _helixConfigService;

        public TimeInZoneManager(IAforoService aforoService, IScheduleManager scheduleManager, ICacheManager cacheManager,
            IPlateService plateService, IEventAggregator eventAggregator, ICameraService cameraService, IHelixConfigService helixConfigService, Logger log)
        {
            _aforoService = aforoService;
            _platesInAforoCache = cacheManager.GetCache<ConcurrentDictionary<string, DictItem>>(GetType());
            _logger = log;
            _plateService = plateService;
            _eventAggregator = eventAggregator;
            _scheduleManager = scheduleManager;
            _cameraService = cameraService;
            _helixConfigService = helixConfigService;
            _distance = helixConfigService.TimeInZonePlateDistance;
        }

        public void Execute(CheckTimeInZoneCommand message, CancellationToken cancellationToken)
        {
            foreach (var aforo in _aforoService.All().Where(c => c.TimeInZoneAlarm))
            {
                // Cutoff time: with MaxMinutesInZone = 30 this is now minus 1800 seconds, and any
                // plate taken before that is overdue.
                var maxTimeInside = DateTime.UtcNow.AddSeconds(-60*aforo.MaxMinutesInZone);
                // An aforo not seen before gets an empty dictionary, so the scan simply finds
                // nothing.
                var platesInAforo = _platesInAforoCache.Get(aforo.Id.ToString(), () => new ConcurrentDictionary<string, DictItem>());
                var all = platesInAforo.Values.ToList();

                // Works on a copied list, so removals inside the loop do not change the set being
                // visited.
                foreach (var dictItem in all.ToList().Where(c=>c.TakenOn.ToUniversalTime() < maxTimeInside))
                {
                    _eventAggregator.PublishEvent(new TimeInZoneEvent(dictItem.Id, aforo.Id, dictItem.TakenOn));
                    DictItem removed;
                    // Removing the entry means the next scan will not see it again, so the alarm
                    // is raised once per entry.
                    platesInAforo.TryRemove(dictItem.Plate, out removed);
                    // Execute is synchronous, so the async plate calls are waited on in place.
                    var plate = _plateService.GetAsync(dictItem.Id).GetAwaiter().GetResult();
                    plate.IsAlarm = true;
                    plate.TimeInZoneAlarm = true;
                    _plateService.UpdateTimeInZoneAlarmAsync(plate).GetAwaiter().GetResult();
                    _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
                }
            }
        }

        public async Task HandleAsync(PlateAddedEvent message)
        {
            var plate = message.Plate;
            // Whitelisted plates are skipped entirely, so they are neither added to nor removed
            // from any aforo.
            if (await _scheduleManager.IsOnWhitelistAsync(plate).ConfigureAwait(false))
            {
                _logger.Trace("Vehicle {0} on whitelist", plate.PlateNumber);
                return;
            }

            var camera = _cameraService.Get(plate.CameraId);
            foreach (var aforo in _aforoService.All().Where(c => c.TimeInZoneAlarm))
            {
                var platesInAforo = _platesInAforoCache.Get(aforo.Id.ToString(), () => new ConcurrentDictionary<string, DictItem>());
                
                // A camera may be both an entrance and an exit for the same aforo, in which case
                // both blocks run in order.
                if (aforo.EntranceCameraIds.Contains(camera.Id))
                {

                    // The direction is accepted if direction is ignored, either direction is
                    // unknown, the vehicle is stopped, or the direction matches. Otherwise the
                    // vehicle is taken to be leaving, so the entrance camera removes it.
                    if (aforo.IgnoreCarDirection || camera.ExpectedDirection == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Stopped || plate.Direction == camera.ExpectedDirection)
                    {
                        _logger.Trace("Entance: Adding Vehicle {0} to aforo {1}", plate.PlateNumber, aforo.Id);
                        // TryAdd keeps the first sighting, so seeing the same plate again does not
                        // reset its TakenOn clock.
                        platesInAforo.TryAdd(plate.PlateNumber, new DictItem() {Id = plate.Id, TakenOn = plate.TakenOn, Plate = plate.PlateNumber});
                    }
                    else
                    {
                        _logger.Trace("Entance: Removing Vehicle {0} from aforo {1}", plate.PlateNumber, aforo.Id);
                        RemoveItem(platesInAforo, plate.PlateNumber);
                    }
                }
                if (aforo.ExitCameraIds.Contains(camera.Id))
                {
                    // Mirrors the entrance rule: an accepted direction means leaving, while the
                    // opposite direction at an exit camera adds the plate.
                    if (aforo.IgnoreCarDirection || camera.ExpectedDirection == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Stopped || plate.Direction == camera.ExpectedDirection)
                    {
                        _logger.Trace("Exit: Removign vehicle {0} from aforo {1}", plate.PlateNumber, aforo.Id);
                        RemoveItem(platesInAforo, plate.PlateNumber);
                    }
                    else
                    {
                        _logger.Trace("Exit: Adding Vehicle {0} to aforo {1}", plate.PlateNumber, aforo.Id);
                        platesInAforo.TryAdd(plate.PlateNumber, new DictItem() {Id = plate.Id, TakenOn = plate.TakenOn, Plate = plate.PlateNumber});
                    }
                }
            }

        }

        /// <summary>
        /// Drops the read plate from one aforo. With a tolerance above zero it removes every entry
        /// within that Levenshtein distance. For example, with tolerance 1, reading "ABC128" also
        /// removes a stored "ABC123", which allows for one misread character.
        /// </summary>
        private void RemoveItem(ConcurrentDictionary<string, DictItem> dict, string plateNumber)
        {
            DictItem removed;
            if (_distance == 0)
            {
                dict.TryRemove(plateNumber, out removed);
                return;
            }
            if (dict.Values.Any(s =>s.Plate.CheckLevenshteinDistance(plateNumber) <= _distance))
            {
                foreach (var item in dict.Values.Where(s =>s.Plate.CheckLevenshteinDistance(plateNumber) <= _distance))
                {
                    dict.TryRemove(item.Plate, out removed);    
                }
                
            }

        }


        /// <summary>
        /// Returns a snapshot of the plates currently held for the aforo. An unknown aforo gets an
        /// empty dictionary added to the cache.
        /// </summary>
        public ICollection<DictItem> GetValues(int aforoId)
        {
            var platesInAforo = _platesInAforoCache.Get(aforoId.ToString(), () => new ConcurrentDictionary<string, DictItem>());
            return platesInAforo.Values;
        }


        /// <summary>
        /// Re-reads the tolerance so later removals use the newly saved setting.
        /// </summary>
        public void Handle(HelixConfigSavedEvent message)
        {
            _distance = _helixConfigService.TimeInZonePlateDistance;
        }
    }
}
