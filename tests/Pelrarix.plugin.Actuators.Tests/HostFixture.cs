using System;
using System.Collections.Concurrent;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.Framework.Tests;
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
    public sealed class HostFixture : TestHost
    {
        private const string Database = "pelrarix_plugins_actuators";

        public HostFixture()
        {
            AlprReaderPort = Loopback.FreePort();
            Start(Database, beforePlugins: c => c.Resolve<IConfigRepository>().Upsert("alprreaderport", AlprReaderPort.ToString()));
        }

        public int AlprReaderPort { get; }

        public static AlprPlate Plate(string number) =>
            new AlprPlate(DateTime.Now.Ticks / 10000) { PlateNumber = number, NumCharacters = number.Length, PlateCountry = "ESP", PlatePosition = new[] { 1, 2, 3, 4 } };
    }

    [CollectionDefinition("host")]
    public class HostCollection : ICollectionFixture<HostFixture>
    {
    }
}
