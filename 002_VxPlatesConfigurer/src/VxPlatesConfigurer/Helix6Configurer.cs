/*
 * View model for the first Helix server setup, working only through the injected service
 * interfaces: image storage, an "authorize all" switch held on a global schedule, the admin API
 * key, and a Save that creates default zone, plate lists and cameras. Every asynchronous service
 * call is blocked on with GetAwaiter().GetResult(), so each property read and Save wait on the
 * services. Several getters create records as a side effect. The setters of AvailableZones,
 * ThereAreZones and ApiKey ignore the value and only raise PropertyChanged, so bindings re-read
 * getters that query the services again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace VxPlatesConfigurer
{
    public class Helix6Configurer : IHelix6Configurer, INotifyPropertyChanged
    {
        private readonly ICameraService _cameraService;
        private readonly IHelixConfigService _helixConfigService;
        private readonly IPlateListService _plateList;

        private readonly ISetupModel _setupModel;
        private readonly IUserService _userService;
        private readonly IZoneService _zoneService;
        /// <summary>
        /// Zone that Save gives its defaults to; the AvailableZones getter fills it with the first
        /// zone while it is still null.
        /// </summary>
        private Zone _selectedZone;
        private readonly IScheduleService _scheduleService;

        /// <summary>
        /// CallerMemberName supplies the calling property's name, so setters can call this with no
        /// argument.
        /// </summary>
        protected void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public Helix6Configurer(IUserService userService,IScheduleService scheduleService, IPlateListService plateList,
            IZoneService zoneService, ISetupModel setupModel, ICameraService cameraService, IHelixConfigService configService)
        {
            _zoneService = zoneService;
            _scheduleService = scheduleService;
            _plateList = plateList;
            _userService = userService;
            _setupModel = setupModel;
            _cameraService = cameraService;
            _helixConfigService = configService;
        }

        /// <summary>
        /// Pass-through to the config service; nothing is cached here.
        /// </summary>
        public string ImageDirectory
        {
            get => _helixConfigService.ImagePath;
            set
            {
                _helixConfigService.ImagePath = value;
                NotifyPropertyChanged();
            }
        }

        public bool StoreImages
        {
            get => _helixConfigService.SavePlateImages;
            set
            {
                _helixConfigService.SavePlateImages = value;
                NotifyPropertyChanged();
            }
        }

        public List<Zone> AvailableZones
        {
            get
            {
                // Each read queries the zone service again.
                var zones = _zoneService.All();
                if (SelectedZone == null && zones.Count >= 1)
                {
                    SelectedZone = zones.FirstOrDefault();
                }
                return zones;
            }
            set
            {
                // The assigned value is discarded; the notification only makes bindings read the
                // getter again.
                NotifyPropertyChanged();
            }
        }

        public Zone SelectedZone
        {
            get => _selectedZone;
            set
            {
                _selectedZone = value;
                NotifyPropertyChanged();
            }
        }

        public bool ThereAreZones
        {
            get => _zoneService.All().Any();
            set => NotifyPropertyChanged();
        }

        /// <summary>The global schedule that authorizes all plates, created when missing.</summary>
        private Schedule GetDefaultSchedule()
        {
            // Matched by description, ignoring case under the current culture; the first match
            // wins.
            var defaultSchedule = _scheduleService.AllAsync().GetAwaiter().GetResult()
                .Where(s => s.Description.Equals("dranetia global schedule", StringComparison.CurrentCultureIgnoreCase)).
                FirstOrDefault();

            if (defaultSchedule == null)
            {
                // Nothing matched, so a schedule with unbounded active dates and Global set is
                // created, and the object AddAsync returns replaces the local one.
                defaultSchedule = new Schedule()
                {
                    ActiveFrom = DateTime.MinValue,
                    ActiveUntil = DateTime.MaxValue,
                    AuthExpressionIds = new List<int>(),
                    Description = "Dranetia global schedule",
                    Global = true,
                    Id=0,
                    TimeFrameIds = new List<int>(),
                };
                // ReSharper disable once RedundantAssignment
                defaultSchedule = _scheduleService.AddAsync(defaultSchedule).GetAwaiter().GetResult();
            }
            return defaultSchedule;
        }

        public bool AuthorizeAll
        {
            get
            {
                // Reading this may create the default schedule.
                return GetDefaultSchedule().Global;
            }
            set
            {
                // The schedule is fetched fresh, changed and then persisted, so the stored Global
                // flag is the source of truth.
                var defaultSchedule = GetDefaultSchedule();
                defaultSchedule.Global = value;
                _scheduleService.UpdateAsync(defaultSchedule).GetAwaiter().GetResult();

                NotifyPropertyChanged();
            }
        }

        public string ApiKey
        {
            get
            {
                // The admin is the first user whose claims contain "Admin"; one is created when
                // none exists, so this getter can add a user.
                var users = _userService.AllAsync().GetAwaiter().GetResult();
                var admin = users.Where(c => c.Claims.Contains("Admin")).FirstOrDefault();
                if (admin == null)
                {
                    admin = _userService.AddAsync(new User()
                    {
                        Username = "admin",
                        Password = "admin",
                        Claims = new List<string>() {"Admin"},
                        WrongLoginCount = 0,
                        Audited = false,
                        DisabledUntil = null,
                        Language = "en"
                    }).GetAwaiter().GetResult();
                }
                return admin.ApiKey;
            }
            set
            {
                NotifyPropertyChanged();
            }
        }

        /// <summary>
        /// Steps run in order: admin lookup, default schedule, zone, plate lists, cameras. Returns
        /// true once a zone is found to work on, false when none can be picked.
        /// </summary>
        public bool Save()
        {
            var users = _userService.AllAsync().GetAwaiter().GetResult();
            // Only looked up here, not created; the ApiKey getter is what adds one.
            var admin = users.Where(c => c.Claims.Contains("Admin")).FirstOrDefault();
            // Fetched (or created) first because its Id goes into the zone's ScheduleIds.
            var defaultSched = GetDefaultSchedule();

            if (!_zoneService.All().Any())
            {
                // A "Default" zone is created, linked to the default schedule and to every
                // existing user.
                Zone zone = _zoneService.AddAsync(new Zone()
                {
                    Id = 0,
                    Active = true,
                    DeletedOn = null,
                    InheritSchedules = false,
                    KamikazeAlarm = false,
                    Name = "Default",
                    ParentZoneId = 0,
                    ProwlingAlarm = false,
                    ProwlingMinutes = 0,
                    ProwlingTimesDetected = 0,
                    ScheduleIds = new List<int>() {defaultSched.Id},
                    SpeedAlarm = false,
                    SpeedLimit = 0,
                    TownCode = "",
                    UserIds = _userService.AllAsync().GetAwaiter().GetResult().Select(c => c.Id).ToList()
                }).GetAwaiter().GetResult();
                // These assignments raise notifications. Reading AvailableZones then finds
                // SelectedZone null and at least one zone, so it sets SelectedZone to the first
                // zone and returns the list; FirstOrDefault picks that same zone.
                ThereAreZones = true;
                // ReSharper disable once RedundantAssignment
                AvailableZones = new List<Zone>();
                SelectedZone = AvailableZones.FirstOrDefault();
            }

            // Goes on when exactly one zone exists or a zone is selected; with two zones and
            // nothing selected, Save returns false.
            if (_zoneService.All().Count == 1 || SelectedZone != null)
            {
                //The only one, assigning to the helix default zone
                var zone = SelectedZone ?? _zoneService.All().First();
                // The schedule Id is added only once, and the zone is updated only when it
                // changed.
                if (!zone.ScheduleIds.Contains(defaultSched.Id))
                {
                    zone.ScheduleIds.Add(defaultSched.Id);
                    _zoneService.UpdateAsync(zone).GetAwaiter().GetResult();
                }

                // Each list type is checked per zone, so running Save again adds no duplicate
                // lists; new lists get the zone's users and the admin as owner.
                if (!_plateList.FindByListType(ListType.Blacklist,zone.Id).Any())
                {
                    _plateList.AddAsync(new PlateList()
                    {
                        Id = 0,
                        Color = System.Drawing.Color.Red,
                        Description = "Default blacklist",
                        Name = "Blacklist",
                        OwnerId = admin.Id,
                        Type = ListType.Blacklist,
                        UserIds = zone.UserIds,
                        ZoneId = zone.Id,
                    }).GetAwaiter().GetResult();
                }
                if (!_plateList.FindByListType(ListType.Whitelist, zone.Id).Any())
                {
                    _plateList.AddAsync(new PlateList()
                    {
                        Id = 0,
                        Color = System.Drawing.Color.Black,
                        Description = "Default whitelist",
                        Name = "Whitelist",
                        OwnerId = admin.Id,
                        Type = ListType.Whitelist,
                        UserIds = zone.UserIds,
                        ZoneId = zone.Id,

                    }).GetAwaiter().GetResult();
                }

                // One camera is added for each configured device whose PlateReaderId has none yet,
                // named after the device and placed in the chosen zone.
                foreach (var m in _setupModel.ConfiguredDevices)
                {
                    if (!_cameraService.FindByAlprId(m.PlateReaderId).Any())
                    {
                        _cameraService.AddAsync(new Camera()
                        {
                            Id = 0,
                            Active = true,
                            ExpectedDirection = new VehicleDirection(), 
                            GraceHours = 0,
                            Name = m.FriendlyName,
                            PlateReaderId = m.PlateReaderId,
                            ReportType = new ReportType(),
                            RoiId = 0,
                            ZoneId = zone.Id
                        }).GetAwaiter().GetResult();
                    }
                }
                return true;
            }

            return false;
        }
    }
}
