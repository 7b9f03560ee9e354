using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.Host;
using SyriRen;
using Xunit;

namespace Pelrarix.plugin.Actuators.Tests
{
    /// <summary>The plate events published on the bus of the host that the tests boot.</summary>
    public class PlateRecorder : IHandle<PlateReadedEvent>, IHandle<PlateAuthorizedEvent>
    {
        public static readonly ConcurrentQueue<PlateReadedEvent> Events = new ConcurrentQueue<PlateReadedEvent>();

        public void Handle(PlateReadedEvent message) => Events.Enqueue(message);

        public void Handle(PlateAuthorizedEvent message) => Events.Enqueue(message);
    }

    /// <summary>The framework booted as 023 does, with 009 and 010 beside it, 009 listening on a free port.</summary>
    public sealed class HostFixture : IDisposable
    {
        private const string Database = "pelrarix_plugins_actuators";
        private readonly string _data = TestDb.TempFolder();
        private IContainer _container;

        public HostFixture()
        {
            TestDb.Drop(Database);
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            AlprReaderPort = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            var ctx = new StartupContext("data=" + _data, "dbhost=127.0.0.1");
            new ConfigFileProvider(new AppFolderInfo(ctx)).SetValue("MainDBName", Database);
            Bootstrap.Start(ctx, null, c => _container = c,
                            c => c.Resolve<IConfigRepository>().Upsert("alprreaderport", AlprReaderPort.ToString()));
        }

        public int AlprReaderPort { get; }

        public T Resolve<T>() => _container.Resolve<T>();

        public static AlprPlate Plate(string number) =>
            new AlprPlate(DateTime.Now.Ticks / 10000) { PlateNumber = number, NumCharacters = number.Length, PlateCountry = "ESP", PlatePosition = new[] { 1, 2, 3, 4 } };

        public void Dispose()
        {
            Resolve<IEventAggregator>().PublishEvent(new ApplicationShutdownRequested());
            Directory.Delete(_data, true);
        }
    }

    [CollectionDefinition("host")]
    public class HostCollection : ICollectionFixture<HostFixture>
    {
    }
}
