using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CPPCli;
using Pelrarix.Core.PlateReaders;
using Pelrarix.Framework.Tests;
using Xunit;

namespace Plugins.EvroNor.Tests
{
    /// <summary>
    /// The framework started as the host example starts it, with 008 and 015 beside the tests, on databases of its own:
    /// the VMS stand-in's file (user admin/secret, cameras "Gate A" and "Exit B"), the EvroNor row (all flags set) and
    /// three devices for plate readers 1-3 written before the plug-ins start (and, while 008 has none, a broadcaster that
    /// sends nothing); the API on a free loopback port.
    /// </summary>
    public class EvroNorHost : TestHost
    {
        public const string CoreDb = "pelrarix_evronor_core";
        public const string HelixDb = "pelrarix_evronor_helix6";

        public EvroNorHost()
        {
            var vms = Path.Combine(DataFolder, "vms.txt");
            File.WriteAllLines(vms, new[] { "user\tadmin\tsecret", "camera\tds-1\tdev-1\tGate A", "camera\tds-2\tdev-2\tExit B" });
            Environment.SetEnvironmentVariable("CPPCLI_CORE", vms);
            Vms = Core.Of(vms);
            BaseUrl = FreeHelixUrl() + "/";
            Start(CoreDb, HelixDb, BaseUrl, c =>
            {
                for (var i = 0; i < 3; i++) c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader" });
                Sql("INSERT INTO \"EvroNor\" (\"CoreIP\", \"Username\", \"Password\") VALUES ('127.0.0.1', 'admin', 'secret')");
                Sql("INSERT INTO \"EvroNorDevices\" (\"PlateReaderId\", \"EvroNorId\", \"FriendlyName\") VALUES (1, NULL, 'gate a'), (2, 'ds-2', 'Old name'), (3, NULL, 'Nowhere')");
            });
            WaitFor(() => Equals(3L, TestDb.Scalar(HelixDb, "SELECT COUNT(*) FROM \"Cameras\" WHERE \"Type\" = 0")));
        }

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
        public static bool WaitFor(Func<bool> condition) => WaitFor(condition, 30);
    }

    [CollectionDefinition("EvroNor")]
    public class EvroNorCollection : ICollectionFixture<EvroNorHost>
    {
    }
}
