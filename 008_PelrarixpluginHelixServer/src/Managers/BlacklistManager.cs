/*
 * Raises blacklist alarms for plate reads. When a plate is added or its number changes, DoHandle
 * walks from the plate's zone up through each parent zone. It matches the read against the items
 * of every blacklist attached to those zones. For each match that is inside its active window and
 * outside the repeat-alert interval, it updates the item, publishes alert events and writes an
 * audit entry. The matched list ids are then stored on the plate. The alert interval and match
 * distance are cached in fields and refreshed when the configuration is saved.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Mail;
using System.Threading.Tasks;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Mailing;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Pelrarix.Core.PlateReaders;
using NLog;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class BlacklistManager : IHandleAsync<PlateAddedEvent>,
        IHandleAsync<PlateNumberModifiedEvent>,
        IHandle<HelixConfigSavedEvent>,
        IHandleAsync<APIStartedEvent>
    {
        private readonly IAuditService _auditService;
        private readonly ICameraService _cameraService;
        private readonly Logger _logger;
        private readonly IPlateListService _plateListService;
        private readonly IPlateService _plateService;
        private readonly IListItemService _listItemService;
        private readonly IHelixConfigService _helixConfigService;
        private readonly IEventAggregator _eventAggregator;
        private readonly IZoneService _zoneService;
        /// <summary>
        /// Minimum seconds between two alerts for the same item; 0 or less turns throttling off. It
        /// is read in the constructor and replaced on each configuration save.
        /// </summary>
        private int _secondsBetweenAlerts;
        /// <summary>
        /// Largest CheckLevenshteinDistance result that still counts as a match, so above 0 a read
        /// need not equal the listed plate exactly.
        /// </summary>
        private int _distance;

        private object myLock = new object();

        public BlacklistManager(IEventAggregator eventAggregator, IAuditService auditService,
            IHelixConfigService helixConfigService,
            IListItemService listItemService, IPlateService plateService, IZoneService zoneService,
            IPlateListService plateListService, ICameraService cameraService, Logger logger)
        {
            _logger = logger;
            _zoneService = zoneService;
            _plateListService = plateListService;
            _plateService = plateService;
            _listItemService = listItemService;
            _helixConfigService = helixConfigService;
            _eventAggregator = eventAggregator;
            _auditService = auditService;
            _secondsBetweenAlerts = helixConfigService.SecondsBetweenAlerts;
            _distance = helixConfigService.BlacklistLevenshteinDistance;
            _cameraService = cameraService;
        }

        public async Task HandleAsync(PlateAddedEvent message)
        {
            await DoHandle(message.Plate).ConfigureAwait(false);
        }

        private async Task DoHandle(Plate plate)
        {
            var zone = _zoneService.Get(plate.ZoneId);
            // Distinct ids of the lists that raised an alert, gathered across every zone of the
            // walk.
            var lists = new List<int>();

            // Climbs the zone tree. The loop ends after the zone whose ParentZoneId is 0, or at
            // once if the zone lookup returns null or the plate is null.
            while (zone != null && plate != null)
            {
                var pl = _plateListService.FindByListType(ListType.Blacklist, zone.Id);
                foreach (var list in pl)
                {
                    // An item matches when its plate is within _distance of the read number and
                    // the read time, compared in UTC, lies inside ActiveFrom..ActiveUntil, both
                    // ends inclusive.
                    var items = _listItemService.FindByListId(list.Id).Where(p =>
                        p.Plate.CheckLevenshteinDistance(plate.PlateNumber) <= _distance &&
                        p.ActiveFrom.ToUniversalTime() <= plate.TakenOn.ToUniversalTime() &&
                        p.ActiveUntil.ToUniversalTime() >= plate.TakenOn.ToUniversalTime());
                    foreach (var item in items)
                    {
                        // Throttle example: with 60 seconds and a LastDetection of 10:00:00, a
                        // read at 10:00:30 is skipped because 10:01:00 is later, while a read at
                        // 10:01:00 or after alerts again.
                        if (item.LastDetection.HasValue && _secondsBetweenAlerts > 0)
                        {
                            if (item.LastDetection.Value.ToUniversalTime().AddSeconds(_secondsBetweenAlerts) >
                                plate.TakenOn.ToUniversalTime())
                                continue;
                        }
                        if (!lists.Contains(item.ListId))
                        {
                            lists.Add(item.ListId);
                        }

                        // HitCount and LastDetection are saved before the events go out, so the
                        // next read is throttled against this one.
                        item.HitCount++;
                        item.LastDetection = plate.TakenOn.ToUniversalTime();
                        await _listItemService.UpdateDetectionAsync(item).ConfigureAwait(false);
                        _eventAggregator.PublishEvent(new BlacklistEvent(plate.Id, item.Id));
                        // The generic PlateBlacklistEvent needs the camera's reader id. A
                        // ModelNotFoundException here is only logged, so the audit entry below is
                        // still written.
                        try
                        {
                            var camera = _cameraService.Get(plate.CameraId);
                            _eventAggregator.PublishEvent(new PlateBlacklistEvent(plate.ToAlprPlate(camera.PlateReaderId), camera.PlateReaderId));
                        }
                        catch (ModelNotFoundException modelNotFoundException)
                        {
                            _logger.Warn("Couldn't launch generic blacklist event.", modelNotFoundException);
                        }
                        _auditService.AddSystemEvent(item, "BlacklistAlert", MethodResult.OK);
                    }
                }

                // ParentZoneId 0 marks a root zone.
                if (zone.ParentZoneId != 0)
                    zone = _zoneService.Get(zone.ParentZoneId);
                else
                    zone = null;
            }
            // The plate is flagged and saved once, after all zones, and only if at least one item
            // alerted; a plate whose matches were all throttled is left unchanged.
            if (lists.Count > 0)
            {
                plate.IsAlarm = true;
                plate.AlarmListIds = lists;
                plate.BlacklistAlarm = true;
                await _plateService.UpdateBlacklistAlarmAsync(plate).ConfigureAwait(false);
                _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
            }
        }

        public void Handle(HelixConfigSavedEvent message)
        {
            // Both settings are replaced under one lock so they change together.
            lock (myLock)
            {
                _secondsBetweenAlerts = _helixConfigService.SecondsBetweenAlerts;
                _distance = _helixConfigService.BlacklistLevenshteinDistance;
            }
        }

        public async Task HandleAsync(PlateNumberModifiedEvent message)
        {
            await DoHandle(message.NewPlate).ConfigureAwait(false);
        }

        /// <summary>
        /// At startup this only logs each blacklist's name and item count; it changes no state.
        /// </summary>
        public async Task HandleAsync(APIStartedEvent message)
        {
            var lists = _plateListService.All().Where(l => l.Type == ListType.Blacklist);
            foreach (var plateList in lists)
            {
                _logger.Debug("Decoding list: {0}", plateList.Name);
                var items = _listItemService.FindByListId(plateList.Id);
                _logger.Debug("List: {0} has {1} items.", plateList.Name, items.Count);
            }
            await Task.FromResult(true).ConfigureAwait(false);
        }
    }
}
