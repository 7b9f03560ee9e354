using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders;
using Pelrarix.Framework.Tests;
using Pelrarix.Host;
using Pelrarix.plugin.HelixServer.Events;
using Xunit;

namespace HelixServer.Tests
{
    /// <summary>
    /// The framework started in this process as the host example starts it, with the HelixServer plug-in beside the
    /// tests, on databases of its own and its API on a free loopback port; two plate readers in the core database.
    /// </summary>
    public class HelixHost : IDisposable
    {
        public const string CoreDb = "pelrarix_h1_core";
        public const string HelixDb = "pelrarix_h1_helix6";

        private readonly string _data = TestDb.TempFolder();

        public HelixHost()
        {
            TestDb.Drop(CoreDb);
            TestDb.Drop(HelixDb);
            var ctx = new StartupContext("data=" + _data, "dbhost=127.0.0.1");
            var config = new ConfigFileProvider(new AppFolderInfo(ctx));
            config.SetValue("MainDBName", CoreDb);
            config.SetValue("PostgresDBName", HelixDb);
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            config.SetValue("Helix6BaseUrl", "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/helix6");
            probe.Stop();
            Bootstrap.Start(ctx, null, c => Container = c, c =>
            {
                c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader", EnvironmentImagesNumber = 1 });
                c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader" });
            });
            WaitFor("1/3/2/3", "SELECT (SELECT COUNT(*) FROM \"Users\")||'/'||(SELECT COUNT(*) FROM \"TimeFrames\")||'/'||(SELECT COUNT(*) FROM \"AuthExpressions\")||'/'||(SELECT COUNT(*) FROM \"Cameras\")");
        }

        public IContainer Container { get; private set; }

        public T Resolve<T>()
        {
            return Container.Resolve<T>();
        }

        /// <summary>Waits (up to 60 s) until the SQL on the Helix6 database answers the value (the seeding runs asynchronously).</summary>
        private static void WaitFor(object expected, string sql)
        {
            var watch = Stopwatch.StartNew();
            while (!Equals(expected, TestDb.Scalar(HelixDb, sql)) && watch.Elapsed < TimeSpan.FromSeconds(60)) Thread.Sleep(100);
        }

        public void Dispose()
        {
            Container.Resolve<IEventAggregator>().PublishEvent(new ApplicationShutdownRequested());
            Directory.Delete(_data, true);
        }
    }

    [CollectionDefinition("Helix")]
    public class HelixCollection : ICollectionFixture<HelixHost>
    {
    }
}
