using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using CPPCli;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders;
using Pelrarix.Framework.Tests;
using Pelrarix.Host;
using Xunit;

namespace Plugins.EvroNor.Tests
{
    /// <summary>
    /// The framework started as the host example starts it, with 008 and 015 beside the tests, on databases of its own:
    /// the VMS stand-in's file (user admin/secret, cameras "Gate A" and "Exit B"), the EvroNor row (all flags set) and
    /// three devices for plate readers 1-3 written before the plug-ins start (and, while 008 has none, a broadcaster that
    /// sends nothing); the API on a free loopback port.
    /// </summary>
    public class EvroNorHost : IDisposable
    {
        public const string CoreDb = "pelrarix_e1_core";
        public const string HelixDb = "pelrarix_e1_helix6";

        private readonly string _data = TestDb.TempFolder();

        public EvroNorHost()
        {
            TestDb.Drop(CoreDb);
            TestDb.Drop(HelixDb);
            var vms = Path.Combine(_data, "vms.txt");
            File.WriteAllLines(vms, new[] { "user\tadmin\tsecret", "camera\tds-1\tdev-1\tGate A", "camera\tds-2\tdev-2\tExit B" });
            Environment.SetEnvironmentVariable("CPPCLI_CORE", vms);
            Vms = Core.Of(vms);
            var ctx = new StartupContext("data=" + _data, "dbhost=127.0.0.1");
            var config = new ConfigFileProvider(new AppFolderInfo(ctx));
            config.SetValue("MainDBName", CoreDb);
            config.SetValue("PostgresDBName", HelixDb);
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            BaseUrl = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/helix6/";
            probe.Stop();
            config.SetValue("Helix6BaseUrl", BaseUrl);
            Bootstrap.Start(ctx, null, c => Container = c, c =>
            {
                for (var i = 0; i < 3; i++) c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader" });
                Sql("INSERT INTO \"EvroNor\" (\"CoreIP\", \"Username\", \"Password\") VALUES ('127.0.0.1', 'admin', 'secret')");
                Sql("INSERT INTO \"EvroNorDevices\" (\"PlateReaderId\", \"EvroNorId\", \"FriendlyName\") VALUES (1, NULL, 'gate a'), (2, 'ds-2', 'Old name'), (3, NULL, 'Nowhere')");
            });
            WaitFor(() => Equals(3L, TestDb.Scalar(HelixDb, "SELECT COUNT(*) FROM \"Cameras\" WHERE \"Type\" = 0")));
        }

        public IContainer Container { get; private set; }

        public Core Vms { get; private set; }

        public string BaseUrl { get; private set; }

        public static object Sql(string sql)
        {
            return TestDb.Scalar(CoreDb, sql);
        }

        /// <summary>The events injected into the VMS for a plate number.</summary>
        public List<NewEvent> Events(string plateNumber)
        {
            lock (Vms)
            {
                return Vms.Events.Where(e => e.Properties.Contains(new KeyValuePair<string, string>("PlateNumber", plateNumber))).ToList();
            }
        }

        /// <summary>Waits up to 30 s for the condition.</summary>
        public static bool WaitFor(Func<bool> condition)
        {
            var watch = Stopwatch.StartNew();
            while (!condition() && watch.Elapsed < TimeSpan.FromSeconds(30)) Thread.Sleep(50);
            return condition();
        }

        public void Dispose()
        {
            Container.Resolve<IEventAggregator>().PublishEvent(new ApplicationShutdownRequested());
            try
            {
                Directory.Delete(_data, true);
            }
            catch (IOException)
            {
                // the logs of the handlers still stopping
            }
        }
    }

    [CollectionDefinition("EvroNor")]
    public class EvroNorCollection : ICollectionFixture<EvroNorHost>
    {
    }
}
