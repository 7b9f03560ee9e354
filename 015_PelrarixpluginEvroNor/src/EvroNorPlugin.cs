/*
 * Forwards plate-reader events to a VXSystem connection by injecting them as situation events. On
 * PluginStartEvent it registers table mappings and logs in with the stored settings. It then
 * reconciles each stored reader-to-device record with the system's data sources and makes sure
 * four situation types exist, caching their type strings. The outcome is kept in _initialized, and
 * the four plate event handlers do nothing unless it is OK. Each handler then rereads the
 * settings, checks its own send flag, finds the device mapped to the plate reader, and injects an
 * event whose properties come from PopulateProperties.
 */
using CPPCli;
using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;
using SyriRen;
using Logger = NLog.Logger;
using PlateAuthorizedEvent = Pelrarix.Core.PlateReaders.Events.PlateAuthorizedEvent;

namespace Pelrarix.plugin.EvroNor
{
    /// <summary>
    /// Initialization outcome. NoInit holds until the start event runs, Fatal follows any failed
    /// step, and only OK lets the handlers inject events.
    /// </summary>
    enum Status
    {
        OK,
        NoInit,
        Fatal
    }

    public class EvroNorPlugin :
        IHandle<PluginStartEvent>,
        IHandle<PlateReadedEvent>,
        IHandleAsync<BlacklistEvent>,
        IHandle<PlateAuthorizedEvent>,
        IHandleAsync<PlateNotAuthorizedEvent>
    {
        private readonly Logger _logger;

        private readonly IEvroNorService _evroNorService;
        private readonly IReaderToDeviceService _readerToDeviceService;
        private readonly IPlateService _plateService;
        private readonly ICameraService _cameraService;
       
        /// <summary>
        /// Situation type strings read back from the system by CreateLPRSituation. They stay null
        /// unless it succeeds, and the handlers only use them after checking that _initialized is
        /// OK.
        /// </summary>
        private string _plateReadType;
        private string _plateBlacklistType;
        private string _plateAuthorizedType;
        private string _plateNotAuthorizedType;

        /// <summary>
        /// Created in InitializeEvroNor. It is then used by CreateLPRSituation and by every event
        /// handler.
        /// </summary>
        private CPPCli.VXSystem _vxSystem;
        /// <summary>
        /// Starting at NoInit means any plate events that arrive before the start event are
        /// ignored.
        /// </summary>
        private Status _initialized = Status.NoInit;

        public EvroNorPlugin(IEvroNorService evroNorService,
            ICameraService cameraService,
            IPlateService plateService,
            IReaderToDeviceService readerToDeviceService,
            Logger logger)
        {
            _logger = logger;
            _evroNorService = evroNorService;

            _readerToDeviceService = readerToDeviceService;
            _plateService = plateService;
            _cameraService = cameraService;
         
        }

        /// <summary>
        /// Ensures the four situation types exist and caches their type strings. It first looks for
        /// each keyword among the existing situations under the prefix and adds only the missing
        /// ones. Any add that does not return Success ends the method with Fatal at once, so later
        /// types are not attempted. It then fetches the list again and requires one match per
        /// keyword.
        /// </summary>
        private Status CreateLPRSituation()
        {
            var systs = _vxSystem.GetSituations();
            // The keyword checks below use Contains, so any type under this prefix that contains
            // the keyword counts as already present.
            var lprGroupSits = systs.Where(s => s.Type.StartsWith("external/pelco/"));

            // lprDetected
            if (!lprGroupSits.Any(s => s.Type.Contains("lprDetected")))
            {
                var newSit = new NewSituation()
                {
                    Severity = 7, //Medium Severity Out of 1-9, where 9 is Critical.
                    Type = "external/pelco/lprDetected",
                    Name = "LPR event",
                };

                // Any result other than Success, including TrialMode, counts as a failure here.
                if (_vxSystem.AddSituation(newSit) != Results.Value.Success)
                {
                    _logger.Error($"Error creating LprDetected Situation");
                    return Status.Fatal;
                }
            }


            // lprBlacklist
            if (!lprGroupSits.Any(s => s.Type.Contains("lprBlacklist")))
            {
                var newSit = new NewSituation()
                {
                    Severity = 9, //Critical Severity Out of 1-9.
                    Type = @"external/pelco/lprBlacklist",
                    Name = "Blacklist LPR event",
                    //Causes to Expand Situation Banner in EvroNor when a situation occurs.
                    ShouldExpandBanner = true,
                };

                if (_vxSystem.AddSituation(newSit) != Results.Value.Success)
                {
                    _logger.Error("Error creating lprBlacklist Situation");
                    return Status.Fatal;
                }
            }

            // lprAuthorized
            if (!lprGroupSits.Any(s => s.Type.Contains("lprAuthorized")))
            {
                var newSit = new NewSituation()
                {
                    Severity = 7,
                    Type = "external/pelco/lprAuthorized",
                    Name = "Authorized LPR event",
                };

                if (_vxSystem.AddSituation(newSit) != Results.Value.Success)
                {
                    _logger.Error("Error creating lprAuthorized Situation");
                    return Status.Fatal;
                }
            }

            // lprNotAuthorized
            if (!lprGroupSits.Any(s => s.Type.Contains("lprNotAuthorized")))
            {
                var newSit = new NewSituation()
                {
                    Severity = 7,
                    Type = "external/pelco/lprNotAuthorized",
                    Name = "Not authorized LPR event",
                };

                if (_vxSystem.AddSituation(newSit) != Results.Value.Success)
                {
                    _logger.Error("Error creating lprNotAuthorized Situation");
                    return Status.Fatal;
                }
            }

            // fill the situation types.
            systs = _vxSystem.GetSituations();
            // The list is fetched again so that situations just added are included. If two types
            // contain the same keyword, SingleOrDefault throws, and the catch in InitializeEvroNor
            // turns that into Fatal.
            var detectedSit = systs.Where(s => s.Type.Contains("/pelco/lprDetected")).SingleOrDefault();
            if (detectedSit == null)
            {
                return Status.Fatal;
            }

            var blacklistSit = systs.Where(s => s.Type.Contains("/pelco/lprBlacklist")).SingleOrDefault();
            if (blacklistSit == null)
            {
                return Status.Fatal;
            }

            var authorizedSit = systs.Where(s => s.Type.Contains("/pelco/lprAuthorized")).SingleOrDefault();
            if (authorizedSit == null)
            {
                return Status.Fatal;
            }

            var notAuthorizedSit = systs.Where(s => s.Type.Contains("/pelco/lprNotAuthorized")).SingleOrDefault();
            if (notAuthorizedSit == null)
            {
                return Status.Fatal;
            }

            // The handlers use these cached strings as the SituationType of each injected event.
            _plateReadType = detectedSit.Type;
            _plateBlacklistType = blacklistSit.Type;
            _plateAuthorizedType = authorizedSit.Type;
            _plateNotAuthorizedType = notAuthorizedSit.Type;
            return Status.OK;
        }

        /// <summary>
        /// Connects and prepares the plugin. It returns OK only when settings exist, login gives
        /// Success or TrialMode, and CreateLPRSituation succeeds. Any exception is logged and
        /// yields Fatal.
        /// </summary>
        private Status InitializeEvroNor()
        {
            try
            {
               

                // GetModel returns null when no settings row is stored.
                var evroNorModel = _evroNorService.GetModel();
                if (evroNorModel == null)
                {
                    _logger.Error("EvroNorSDK is not configured.");
                    return Status.Fatal;
                }

                // The connection is built from the stored CoreIP. Login then uses the stored
                // Username and Password.
                _vxSystem = new VXSystem(evroNorModel.CoreIP, "YOUR_VXSDK_LICENSE_KEY");
                Results.Value code = _vxSystem.Login(evroNorModel.Username, evroNorModel.Password);

                switch (code)
                {
                    // TrialMode falls through to the same path as Success. Every other code leaves
                    // the switch and reaches the error log below.
                    case Results.Value.Success:
                    case Results.Value.TrialMode:
                        if (code == Results.Value.TrialMode)
                        {
                            _logger.Info($"VxSDK is on trial mode");
                        }
                        // Data sources are fetched once and reused to match every stored device
                        // below.
                        var dataSources = _vxSystem.GetDataSources();
                        _logger.Debug($"SDK return dataSources.Count: {dataSources.Count}");
                        var count = 0;
                        foreach (DataSource ds in dataSources)
                        {
                            _logger.Debug($"SDK return ds.Name[{count}]: {ds.Name}");
                            count++;
                        }

                        // Reconciles each stored record with the data sources. A record with no
                        // EvroNorId is matched by FriendlyName, ignoring case, and its data source
                        // Id and host device Id are saved. A record with an EvroNorId is matched
                        // by Id; a missing DeviceId is filled in, and its FriendlyName is replaced
                        // if the system's name differs. Records with no match are only logged.
                        foreach (var device in _readerToDeviceService.All())
                        {
                            //check if UUID is know
                            if (device.EvroNorId.IsNullOrWhiteSpace())
                            {

                                _logger.Debug($"Searching for uuid for DataSource:" + device.FriendlyName);

                                // Names are compared ignoring case, so data sources named "Gate 1"
                                // and "GATE 1" would both match "gate 1". Two matches make
                                // SingleOrDefault throw, and initialization ends as Fatal.
                                var vxData = dataSources.Where(d => d.Name.Equals(device.FriendlyName, StringComparison.InvariantCultureIgnoreCase)).SingleOrDefault();

                                if (vxData != null)
                                {
                                    device.EvroNorId = vxData.Id;
                                    device.DeviceId = vxData.HostDevice.Id;
                                    _logger.Debug($"Uuid for DataSource:" + device.FriendlyName + " is " + device.EvroNorId);
                                    _readerToDeviceService.Update(device);
                                }
                                else
                                {
                                    _logger.Error($"No uuid found for DataSource: " + device.FriendlyName);
                                }
                            }
                            else
                            {
                                // A match on Id confirms that the stored link still exists. When
                                // nothing matches, the record is left unchanged.
                                var vxData = dataSources.Where(d => d.Id.Equals(device.EvroNorId, StringComparison.InvariantCultureIgnoreCase)).SingleOrDefault();

                                if (vxData != null)
                                {
                                    //Check Device ID
                                    if (device.DeviceId.IsNullOrWhiteSpace())
                                    {
                                        device.DeviceId = vxData.HostDevice.Id;
                                        // One record can be saved twice in one pass when both its
                                        // DeviceId and its name change. Each Update writes the
                                        // current state.
                                        _readerToDeviceService.Update(device);
                                    }

                                    //Check Friendly Name
                                    if (!vxData.Name.Equals(device.FriendlyName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // The placeholders are positional: {0} is the id, {1} the
                                        // old name and {2} the new name, so the argument order
                                        // differs from the order in the text.
                                        _logger.Info("Friendly name ({1}) changed to {2} for device {0}", device.EvroNorId, device.FriendlyName, vxData.Name);
                                        device.FriendlyName = vxData.Name;
                                        _readerToDeviceService.Update(device);
                                    }
                                }
                                else
                                {
                                    _logger.Error($"No uuid found in EvroNor: " + device.EvroNorId);
                                }
                            }
                        }

                        // Situations are prepared after the device records are reconciled. A
                        // failure here makes initialization Fatal even though those records were
                        // already updated.
                        if (CreateLPRSituation() != Status.OK)
                        {
                            _logger.Error("Error creating Situations");
                            return Status.Fatal;
                        }

                        return Status.OK;
                }
                // Reached for any login result other than Success and TrialMode.
                _logger.Error("No communication with EvroNor Core check user and password: {0}", code.ToString());
                return Status.Fatal;
            }
            catch (Exception e)
            {
                _logger.Error("Error initializing EvroNorSDK: " + e);
            }
            return Status.Fatal;
        }

        /// <summary>
        /// Table mappings are registered before InitializeEvroNor reads the settings and device
        /// records. Its result decides whether later events are forwarded.
        /// </summary>
        public void Handle(PluginStartEvent message)
        {
            TableMapping.Map();
            _initialized = InitializeEvroNor();
        }


        /// <summary>
        /// Turns a plate into name/value pairs for the event. Through reflection it takes each
        /// public property whose name does not contain "Image" and whose type is not an array,
        /// storing the value's ToString. It then adds the first four PlatePosition values as Left,
        /// Top, Right and Buttom. A null plate gives null.
        /// </summary>
        private List<KeyValuePair<string, string>> PopulateProperties(AlprPlate plate)
        {
            if (plate == null)
            {
                return null;
            }

            var list = new List<KeyValuePair<string, string>>();

            foreach (PropertyInfo p in plate.GetType().GetProperties()
                .Where(s => !s.Name.Contains("Image") && !s.PropertyType.IsArray))
            {
                var value = p.GetValue(plate);
                list.Add(new KeyValuePair<string, string>(p.Name, value.ToString()));
            }

            // A position with fewer than four entries adds no box keys. Entries beyond the fourth
            // are ignored.
            if (plate.PlatePosition.Count() >= 4)
            {
                list.Add(new KeyValuePair<string, string>("Left", plate.PlatePosition[0].ToString()));
                list.Add(new KeyValuePair<string, string>("Top", plate.PlatePosition[1].ToString()));
                list.Add(new KeyValuePair<string, string>("Right", plate.PlatePosition[2].ToString()));
                list.Add(new KeyValuePair<string, string>("Buttom", plate.PlatePosition[3].ToString()));
            }
            return list;
        }

        /// <summary>
        /// Forwards a plate read. It needs the OK state, stored settings, SendRead enabled, and a
        /// record for the reader; otherwise it logs and returns.
        /// </summary>
        public void Handle(PlateReadedEvent message)
        {
            if (_initialized == Status.OK)
            {
                var evroNorModel = _evroNorService.GetModel();
                if (evroNorModel == null)
                {
                    _logger.Error("EvroNorSDK is not configured.");
                    return;
                }

                if (!evroNorModel.SendRead)
                {
                    _logger.Trace("Event send read is disabled");
                    return;
                }

                var readerToDevice = _readerToDeviceService.GetByPlateReader(message.PlateReaderId);

                if (readerToDevice == null)
                {
                    _logger.Warn("Plate reader {0} is not configured.", message.PlateReaderId);
                    return;
                }

                var dict = PopulateProperties(message.Plate);
                // TimeStamp times TicksPerMillisecond is taken as a tick count from
                // DateTime.MinValue in local time, then converted to UTC. For example, a TimeStamp
                // of 1000 gives 10,000,000 ticks, one second past MinValue. The using block
                // disposes the event after injection.
                using (var newEvt = new NewEvent
                {
                    SituationType = _plateReadType,
                    //EvroNor event arrives in UTC Time.
                    Time = new DateTime(message.Plate.TimeStamp*TimeSpan.TicksPerMillisecond, DateTimeKind.Local).ToUniversalTime(),
                    GeneratorDeviceId = readerToDevice.DeviceId,
                    SourceDeviceId = readerToDevice.DeviceId,
                    Properties = dict
                })

                {
                    // The injection result is only logged. The handler returns normally whatever
                    // the result is.
                    var evtResult = _vxSystem.InjectEvent(newEvt);
                    _logger.Debug($"Event {_plateReadType} injected with result: {evtResult}");
                }
            }
        }

        /// <summary>
        /// Forwards a blacklist hit when SendBlacklist is enabled. It loads the stored plate
        /// asynchronously, and ends without logging if the plate or its camera is missing. The
        /// plate is converted with the camera's reader id.
        /// </summary>
        public async Task HandleAsync(BlacklistEvent message)
        {
            if (_initialized == Status.OK)
            {
                var evroNorModel = _evroNorService.GetModel();
                if (evroNorModel == null)
                {
                    _logger.Error("EvroNorSDK is not configured.");
                    return;
                }

                if (!evroNorModel.SendBlacklist)
                {
                    _logger.Trace("Event send blacklist is disabled");
                    return;
                }


                var plate =  await _plateService.GetAsync(message.PlateId).ConfigureAwait(false);
                // The camera lookup is skipped when no plate is found.
                var camera = plate != null ? _cameraService.Get(plate.CameraId) : null;



                if (plate != null && camera != null)
                {
                    var readerToDevice = _readerToDeviceService.GetByPlateReader(camera.PlateReaderId);

                    if (readerToDevice == null)
                    {
                        _logger.Warn("Plate reader {0} is not configured.", camera.PlateReaderId);
                        return;
                    }

                    var dict = PopulateProperties(plate.ToAlprPlate(camera.PlateReaderId));
                    // Unlike the read and authorized events, the time here comes from the stored
                    // plate's TakenOn, converted to UTC.
                    using (var newEvt = new NewEvent
                    {
                        SituationType = _plateBlacklistType,
                        //EvroNor event arrives in UTC Time.
                        Time = plate.TakenOn.ToUniversalTime(),
                        GeneratorDeviceId = readerToDevice.DeviceId,
                        SourceDeviceId = readerToDevice.DeviceId,
                        Properties = dict
                    })
                    {
                        var evtResult = _vxSystem.InjectEvent(newEvt);
                        _logger.Debug($"Event {_plateBlacklistType} injected with result: {evtResult}");
                    }
                }
            }
        }

        /// <summary>
        /// Forwards a not-authorized plate when SendNoAuth is enabled, following the same steps as
        /// the blacklist handler. Unlike that handler, it expects the plate and its camera to
        /// exist.
        /// </summary>
        public async Task HandleAsync(PlateNotAuthorizedEvent message)
        {
            if (_initialized == Status.OK)
            {
                var evroNorModel = _evroNorService.GetModel();
                if (evroNorModel == null)
                {
                    _logger.Error("EvroNorSDK is not configured.");
                    return;
                }

                if (!evroNorModel.SendNoAuth)
                {
                    _logger.Trace("Event send no auth is disabled");
                    return;
                }


                var plate = await _plateService.GetAsync(message.PlateId).ConfigureAwait(false);
                var camera = _cameraService.Get(plate.CameraId);
                var readerToDevice = _readerToDeviceService.GetByPlateReader(camera.PlateReaderId);

                if (readerToDevice == null)
                {
                    _logger.Warn("Plate reader {0} is not configured.", camera.PlateReaderId);
                    return;
                }

                var dict = PopulateProperties(plate.ToAlprPlate(camera.PlateReaderId));
                using (var newEvt = new NewEvent
                {
                    SituationType = _plateNotAuthorizedType,
                    //EvroNor event arrives in UTC Time.
                    Time = plate.TakenOn.ToUniversalTime(),
                    GeneratorDeviceId = readerToDevice.DeviceId,
                    SourceDeviceId = readerToDevice.DeviceId,
                    Properties = dict
                })
                {
                    var evtResult = _vxSystem.InjectEvent(newEvt);
                    _logger.Debug($"Event {_plateNotAuthorizedType} injected with result: {evtResult}");
                }
            }

        }

        /// <summary>
        /// Mirrors the read handler, gated by SendAuth and tagged with the authorized situation
        /// type. It uses the same conversion from TimeStamp to UTC.
        /// </summary>
        public void Handle(PlateAuthorizedEvent message)
        {
            if (_initialized == Status.OK)
            {
                var evroNorModel = _evroNorService.GetModel();
                if (evroNorModel == null)
                {
                    _logger.Error("EvroNorSDK is not configured.");
                    return;
                }

                if (!evroNorModel.SendAuth)
                {
                    _logger.Trace("Event send auth is disabled");
                    return;
                }

                var readerToDevice = _readerToDeviceService.GetByPlateReader(message.PlateReaderId);

                if (readerToDevice == null)
                {
                    _logger.Warn("Plate reader {0} is not configured.", message.PlateReaderId);
                    return;
                }

                var dict = PopulateProperties(message.Plate);
                using (var newEvt = new NewEvent
                {
                    SituationType = _plateAuthorizedType,
                    // EvroNor event arrives in UTC Time.
                    Time = new DateTime(message.Plate.TimeStamp*TimeSpan.TicksPerMillisecond, DateTimeKind.Local).ToUniversalTime(),
                    GeneratorDeviceId = readerToDevice.DeviceId,
                    SourceDeviceId = readerToDevice.DeviceId,
                    Properties = dict
                })
                {
                    var evtResult = _vxSystem.InjectEvent(newEvt);
                    _logger.Debug($"Event {_plateAuthorizedType} injected with result: {evtResult}");
                }

            }

        }

    }
}
