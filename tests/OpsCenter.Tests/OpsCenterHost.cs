using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using Pelco.Phoenix.PluginHostInterfaces;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Messaging;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.OpsCenter;
using Pelrarix.OpsCenter.Events;
using Pelrarix.plugin.EvroNor;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Zones;
using SyriRen;
using Xunit;

namespace OpsCenter.Tests
{
    /// <summary>
    /// The server side: the framework started in this process with 008 and 015 beside the tests, on databases of its
    /// own, the API on a free loopback port; a zone with the reader camera of plate reader 71, which the video-management
    /// server knows as "Gate" (ds-71), a blacklist and a whitelist. The client side: the plug-in logged in with the admin's API key.
    /// </summary>
    public sealed class OpsCenterHost : TestHost
    {
        public const string CoreDb = "pelrarix_opscenter_core";
        public const string HelixDb = "pelrarix_opscenter_helix6";
        public const int PlateReader = 71;

        public OpsCenterHost()
        {
            BaseUrl = FreeHelixUrl();
            Start(CoreDb, HelixDb, BaseUrl);
            WaitFor(() => 1L.Equals(TestDb.Scalar(HelixDb, "SELECT COUNT(*) FROM \"Users\"")));

            ApiKey = Resolve<IUserService>().GetAsync(1).Result.ApiKey;
            var zone = Resolve<IZoneService>().AddAsync(new Zone { Name = "Gate", Active = true, ScheduleIds = new List<int>(), UserIds = new List<int>() }).Result;
            Camera = Resolve<ICameraService>().AddAsync(new Camera { Name = "Gate", ZoneId = zone.Id, PlateReaderId = PlateReader, Type = CameraType.Reader, Active = true, ReportType = ReportType.Both }).Result;
            Resolve<IReaderToDeviceService>().Insert(new ReaderToDeviceModel { PlateReaderId = PlateReader, EvroNorId = "ds-71", FriendlyName = "Gate" });
            foreach (var type in new[] { ListType.Blacklist, ListType.Whitelist })
            {
                Resolve<IPlateListService>().AddAsync(new PlateList { Name = type.ToString(), Type = type, Color = System.Drawing.Color.Red, ZoneId = zone.Id, OwnerId = 1, UserIds = new List<int>() }).Wait();
            }

            Plugin = new Plugin();
            Plugin.Login(BaseUrl, ApiKey);
            Assert.NotNull(Plugin.Events.Next<ValidLoginCredentialEvent>());
        }

        public string BaseUrl { get; }
        public string ApiKey { get; }
        public Camera Camera { get; }
        public Plugin Plugin { get; }

        /// <summary>A plate read by plate reader 71 now.</summary>
        public void Read(string number)
        {
            var plate = new AlprPlate(DateTime.Now.Ticks / 10000)
            {
                PlateNumber = number, NumCharacters = number.Length, PlateCountry = "ESP", VehicleMake = "", VehicleModel = "", VehicleColor = "",
                PlatePosition = new[] { 20, 30, 120, 60 }, GlobalConfidence = 90
            };
            Publish(new PlateReadedEvent(plate, PlateReader));
        }

        /// <summary>Waits up to 20 s for the condition.</summary>
        public static bool WaitFor(Func<bool> condition) => WaitFor(condition, 20);
    }

    [CollectionDefinition("OpsCenter")]
    public class OpsCenterCollection : ICollectionFixture<OpsCenterHost>
    {
    }

    /// <summary>
    /// What the plug-in's constructor and Login do (PelrarixPlugin itself is a WPF class): its container, the host's
    /// credential store registered in it, the stored credentials handed to its configuration.
    /// </summary>
    public sealed class Plugin
    {
        private readonly IContainer _container = PelcoContainerBuilder.Build(new StartupContext(Array.Empty<string>()));

        public Plugin()
        {
            _container.Register<IOCCHost1>(Host);
        }

        public CredentialStore Host { get; } = new CredentialStore();

        public Recorder Events => _container.Resolve<Recorder>();

        public IHelix6Service Service => _container.Resolve<IHelix6Service>();

        public void Login(string url, string apiKey)
        {
            _container.Resolve<IPelrarixPluginConfiguration>().LoginCredentials = new LoginCredentials { URL = url, ApiKey = apiKey }.ToJson().Deserialize<LoginCredentials>();
        }
    }

    /// <summary>The host's store of the plug-in's credentials.</summary>
    public class CredentialStore : IOCCHost1
    {
        public readonly ConcurrentQueue<string> Stored = new ConcurrentQueue<string>();

        public void StoreCredentials(string credentials) => Stored.Enqueue(credentials);

        public void RegisterForOnScreenNotifications(bool register)
        {
        }
    }

    /// <summary>The plug-in's events of logging in and of live plates, as its control and view model get them.</summary>
    public class Recorder : IHandle<ValidLoginCredentialEvent>, IHandle<InvalidLoginCredentialEvent>, IHandle<SignalRConnectedEvent>, IHandle<NewPlateEvent>
    {
        private readonly BlockingCollection<IEvent> _events = new BlockingCollection<IEvent>();

        public void Handle(ValidLoginCredentialEvent message) => _events.Add(message);
        public void Handle(InvalidLoginCredentialEvent message) => _events.Add(message);
        public void Handle(SignalRConnectedEvent message) => _events.Add(message);
        public void Handle(NewPlateEvent message) => _events.Add(message);

        /// <summary>The next event of the type (that matches), waiting up to 20 s; the others before it are dropped.</summary>
        public T Next<T>(Func<T, bool> match = null) where T : class
        {
            var watch = Stopwatch.StartNew();
            while (_events.TryTake(out var e, TimeSpan.FromSeconds(Math.Max(0, 20 - watch.Elapsed.TotalSeconds))))
            {
                if (e is T found && (match == null || match(found))) return found;
            }
            return null;
        }
    }
}
