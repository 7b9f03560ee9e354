/*
 * Decides whether a plate read is authorized and records that decision on the plate. A plate on a
 * whitelist of its zone or any ancestor zone is always OK. Otherwise the zone chain is walked
 * while zones inherit schedules, and a currently active schedule authorizes the plate if it is
 * global, if one of its regular expressions matches the number, or if a stored authorization links
 * the plate to that zone and schedule. Added and renumbered plates both run through DoHandle,
 * which only persists and publishes when the status actually changes. Other managers call
 * IsOnWhitelistAsync to skip alarms for whitelisted plates.
 */
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Newtonsoft.Json;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Pelrarix.Common.Composition;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class ScheduleManager : IScheduleManager, IHandleAsync<PlateAddedEvent>, IHandleAsync<PlateNumberModifiedEvent>
    {
        private readonly IScheduleService _scheduleService;
        private readonly IZoneService _zoneService;
        private readonly IAuthorizationService _authorizationService;
        private readonly Logger _logger;
        private readonly IEventAggregator _eventAggregator;
        private readonly IPlateListService _plateListService;
        private readonly IPlateService _plateService;
        private readonly IListItemService _listItemService;
        private readonly ICameraService _cameraService;
        public ScheduleManager(IScheduleService scheduleService, ICameraService cameraService, IZoneService zoneService, IAuthorizationService authorizationService, IEventAggregator eventAggregator, IPlateService plateService, IPlateListService plateListService, IListItemService listItemService, IContainer container, Logger logger)
        {
            _scheduleService = scheduleService;
            _authorizationService = authorizationService;
            _zoneService = zoneService;
            _eventAggregator = eventAggregator;
            _plateListService = plateListService;
            _listItemService = listItemService;
            _plateService = plateService;
            _cameraService = cameraService;
            _logger = logger;
        }

        /// <summary>
        /// A null zone is replaced by the plate's own zone; the check then recurses through parent
        /// zones until a match or the top of the chain.
        /// </summary>
        public async Task<bool> IsOnWhitelistAsync(Plate plate, Zone zone)
        {
            if (zone == null)
            {
                zone = _zoneService.Get(plate.ZoneId);

            }
            if (zone != null)
            {
                foreach (var list in _plateListService.FindByListType(ListType.Whitelist, zone.Id))
                {
                    // Both bounds are strict, so a plate read exactly at ActiveFrom or ActiveUntil
                    // is not treated as whitelisted.
                    if (_listItemService.FindByListId(list.Id).Any(p => p.Plate == plate.PlateNumber && p.ActiveFrom < plate.TakenOn && p.ActiveUntil > plate.TakenOn))
                    {
                        return true;
                    }
                }

                // A parent id that cannot be loaded ends the search with false instead of
                // throwing.
                if (zone.ParentZoneId > 0)
                {
                    try
                    {
                        zone = _zoneService.Get(zone.ParentZoneId);
                    }
                    catch (ModelNotFoundException)
                    {
                        return false;
                    }

                    return await IsOnWhitelistAsync(plate, zone).ConfigureAwait(false);
                }
            }
            return false;
        }

        /// <summary>
        /// Returns OK when no zone in the inherited chain has schedules, NoAuth when some zone has
        /// schedules but none authorizes the read.
        /// </summary>
        public async Task<VehicleStatus> CheckStatusAsync(Plate plate, Zone zone = null)
        {
            var authorized = VehicleStatus.OK;
            if (zone == null)
            {
                zone = _zoneService.Get(plate.ZoneId);
            }

            // The whitelist is checked first and climbs parents regardless of InheritSchedules,
            // unlike the schedule walk below.
            var onWhitelist = await IsOnWhitelistAsync(plate, zone).ConfigureAwait(false);
            if (onWhitelist)
            {
                return VehicleStatus.OK;
            }

            while (zone != null)
            {
                // Once any visited zone has schedules the default flips to NoAuth, and only an
                // explicit match further on returns OK.
                if (zone.ScheduleIds.Count > 0)
                {
                    authorized = VehicleStatus.NoAuth;
                    // Authorizations are fetched once per zone and reused for every schedule of
                    // that zone.
                    var authorizations = await _authorizationService.FindAuthorizationAsync(plate.PlateNumber, plate.TakenOn, zone.Id).ConfigureAwait(false);
                    foreach (var schedule in await _scheduleService.GetAsync(zone.ScheduleIds).ConfigureAwait(false))
                    {
                        // Unlike whitelist items, schedule bounds are inclusive at both ends.
                        if (schedule.ActiveFrom <= plate.TakenOn && schedule.ActiveUntil >= plate.TakenOn)
                        {
                            // When a schedule has time frames, the read's local time must fall
                            // inside at least one; otherwise this schedule is skipped but the
                            // others still get checked.
                            if (schedule.TimeFrameIds.Count > 0 && !schedule.TimeFrames.Value.Any(t => plate.TakenOn.ToLocalTime().IsInside(t)))
                            {
                                continue;
                            }

                            if (schedule.Global)
                            {
                                return VehicleStatus.OK;
                            }

                            if (schedule.AuthExpressionIds.Count>0)
                            {
                                foreach (var exp in schedule.AuthExpressions.Value)
                                {
                                    // Case-insensitive, so an expression written in upper case
                                    // also matches a plate number read in lower case.
                                    var expression = new Regex(exp.RegExpression, RegexOptions.IgnoreCase);
                                    if (expression.IsMatch(plate.PlateNumber))
                                    {
                                        return VehicleStatus.OK;
                                    }
                                }
                            }
                            // Only authorizations that list this exact zone and schedule count; an
                            // authorization for a parent zone helps only when that parent is
                            // visited.
                            if (authorizations.Any(a => a.ZoneSchedules.Any(z => z.ZoneId == zone.Id && z.ScheduleIds.Contains(schedule.Id))))
                            {
                                _logger.Info("Vehicle {0} authorized on zone {1} by schedule {2}", plate.PlateNumber, zone.Id, schedule.Id);
                                return VehicleStatus.OK;
                            }
                        }
                    }
                }
                // Schedules of a parent apply only when the child opts in via InheritSchedules; a
                // missing parent ends the walk with the status found so far.
                if (zone.ParentZoneId > 0 && zone.InheritSchedules)
                {
                    try
                    {
                        zone = _zoneService.Get(zone.ParentZoneId);
                    }
                    catch (ModelNotFoundException)
                    {
                        zone = null;
                    }
                }
                else
                {
                    zone = null;
                }
            }
            return authorized;
        }


        /// <summary>
        /// Writes the status and publishes events only when the computed status differs from the
        /// stored one, so repeated events for an unchanged plate produce no traffic.
        /// </summary>
        private async Task DoHandle(Plate plate, ModelAction action = ModelAction.Added)
        {
            var vehicleStatus = await CheckStatusAsync(plate).ConfigureAwait(false);
            if (vehicleStatus != plate.Status)
            {
                plate.Status = vehicleStatus;
                await _plateService.UpdateStatusAsync(plate).ConfigureAwait(false);
                // Published after the status update so listeners see the new value.
                _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
                if (plate.Status == VehicleStatus.OK)
                {
                    var camera = _cameraService.Get(plate.CameraId);
                    // Two events go out for an authorized plate: one carrying the reader-level
                    // plate built for the camera's plate reader, and one carrying just the plate
                    // and zone ids.
                    _eventAggregator.PublishEvent(new Pelrarix.Core.PlateReaders.Events.PlateAuthorizedEvent(PlateMapper.ToAlprPlate(plate, camera.PlateReaderId), camera.PlateReaderId));
                    _eventAggregator.PublishEvent(new Pelrarix.plugin.HelixServer.Events.PlateAuthorizedEvent(plate.Id, plate.ZoneId));
                }
                if(plate.Status == VehicleStatus.NoAuth)
                {
                    _eventAggregator.PublishEvent(new PlateNotAuthorizedEvent(plate.Id, plate.ZoneId));
                }
            }
        }

        public async Task HandleAsync(PlateAddedEvent plateEvent)
        {
            await DoHandle(plateEvent.Plate).ConfigureAwait(false);
        }

        public async Task HandleAsync(PlateNumberModifiedEvent message)
        {
            // Renumbered plates are rechecked with their new number, which may turn a previously
            // unauthorized read into an authorized one or the reverse.
            await DoHandle(message.NewPlate, ModelAction.Updated).ConfigureAwait(false);
        }
    }


    /// <summary>
    /// Plain holder pairing a record id with a plate text and its capture time.
    /// </summary>
    public class DictItem
    {
        public int Id { get; set; }
        public string Plate { get; set; }
        public System.DateTime TakenOn { get; set; }
    }


}
