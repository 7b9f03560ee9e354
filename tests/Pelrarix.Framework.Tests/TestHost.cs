using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Messaging;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Host;

namespace Pelrarix.Framework.Tests
{
    /// <summary>
    /// The framework started in this process as the host example and 023 start it, with the plug-ins beside the tests, on a
    /// data folder of its own; asked to shut down, and its folder deleted, on Dispose.
    /// </summary>
    public class TestHost : IDisposable
    {
        private static readonly ConcurrentDictionary<string, bool> Dropped = new ConcurrentDictionary<string, bool>();

        public string DataFolder { get; } = TestDb.TempFolder();

        public IContainer Container { get; private set; }

        public T Resolve<T>() => Container.Resolve<T>();

        public void Publish<T>(T message) where T : class, IEvent => Resolve<IEventAggregator>().PublishEvent(message);

        protected void Start(string coreDb, string helixDb = null, string helixUrl = null, Action<IContainer> beforePlugins = null)
        {
            Container = Boot(DataFolder, coreDb, helixDb, helixUrl, beforePlugins);
        }

        /// <summary>
        /// Starts the framework on the data folder and the core database (and, where given, the Helix6 database with the API
        /// on the URL), each database dropped the first time this process uses it; the action runs before the plug-ins load.
        /// </summary>
        public static IContainer Boot(string data, string coreDb, string helixDb = null, string helixUrl = null, Action<IContainer> beforePlugins = null)
        {
            foreach (var database in new[] { coreDb, helixDb })
            {
                if (database != null) Dropped.GetOrAdd(database, d => { TestDb.Drop(d); return true; });
            }
            var ctx = new StartupContext("data=" + data, "dbhost=127.0.0.1");
            var config = new ConfigFileProvider(new AppFolderInfo(ctx));
            config.SetValue("MainDBName", coreDb);
            if (helixDb != null)
            {
                config.SetValue("PostgresDBName", helixDb);
                config.SetValue("Helix6BaseUrl", helixUrl);
            }
            IContainer container = null;
            Bootstrap.Start(ctx, null, c => container = c, beforePlugins);
            return container;
        }

        /// <summary>The base URL of the Helix6 API on a free loopback port.</summary>
        public static string FreeHelixUrl() => "http://127.0.0.1:" + Loopback.FreePort() + "/helix6";

        /// <summary>Waits up to the seconds for the condition (the seeding and the plug-ins' handlers run asynchronously).</summary>
        public static bool WaitFor(Func<bool> condition, int seconds)
        {
            var watch = Stopwatch.StartNew();
            while (!condition() && watch.Elapsed < TimeSpan.FromSeconds(seconds)) Thread.Sleep(50);
            return condition();
        }

        public static void Stop(IContainer container) => container.Resolve<IEventAggregator>().PublishEvent(new ApplicationShutdownRequested());

        public static void Delete(string data)
        {
            try
            {
                Directory.Delete(data, true);
            }
            catch (IOException)
            {
                // the logs of the handlers still stopping
            }
        }

        public void Dispose()
        {
            Stop(Container);
            Delete(DataFolder);
        }
    }
}
