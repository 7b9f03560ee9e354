using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Licensing;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Jobs;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.FrameworkProbe;
using Xunit;

namespace Pelrarix.Framework.Tests
{
    public class HostTests : IDisposable
    {
        private const string Database = "pelrarix_fw_host";

        private readonly string _data = TestDb.TempFolder();
        private readonly List<IContainer> _started = new List<IContainer>();

        /// <summary>Starts the framework in this process as 023 does, with the plug-ins beside the tests (the probe).</summary>
        private IContainer Start()
        {
            var container = TestHost.Boot(_data, Database);
            _started.Add(container);
            return container;
        }

        public void Dispose()
        {
            _started.ForEach(TestHost.Stop);
            TestHost.Delete(_data);
        }

        [Fact]
        public async Task Example_starts_the_plugins_beside_it_on_a_migrated_core_database()
        {
            TestDb.Drop("pelrarix_fw_example");
            new ConfigFileProvider(new AppFolderInfo(new StartupContext("data=" + _data))).SetValue("MainDBName", "pelrarix_fw_example");
            var start = new ProcessStartInfo("mono", "PelrarixHost.exe data=" + _data + " dbhost=127.0.0.1")
            {
                WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory,
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true
            };
            using (var host = Process.Start(start))
            {
                try
                {
                    var started = Task.Run(() =>
                    {
                        string line;
                        while ((line = host.StandardOutput.ReadLine()) != null && !line.StartsWith("Started")) { }
                        return line != null;
                    });
                    Assert.True(await Task.WhenAny(started, Task.Delay(TimeSpan.FromSeconds(120))) == started && await started);
                    Assert.True(File.Exists(Path.Combine(_data, "probe.started")));
                    Assert.Equal(41L, TestDb.Scalar("pelrarix_fw_example", "SELECT MAX(\"Version\") FROM \"VersionInfo\""));
                    Assert.Equal(5L, TestDb.Scalar("pelrarix_fw_example", "SELECT COUNT(*) FROM \"VersionInfo\" WHERE \"Version\" IN (1, 22, 23, 24, 41)"));

                    host.StandardInput.Close();
                    Assert.True(host.WaitForExit(30000));
                    Assert.Equal(0, host.ExitCode);
                    Assert.True(File.Exists(Path.Combine(_data, "probe.stopped")));
                }
                finally
                {
                    if (!host.HasExited) host.Kill();
                }
            }
        }

        [Fact]
        public void Published_event_reaches_sync_and_async_handlers_past_a_failing_one()
        {
            Start().Resolve<IEventAggregator>().PublishEvent(new ProbeEvent { Name = "e1" });

            Assert.Contains("sync e1", Seen.Items);
            Assert.True(Seen.WaitFor("async e1"));
        }

        [Fact]
        public void Pushed_command_is_executed()
        {
            Start().Resolve<ICommandQueueManager>().Push(new ProbeCommand { Name = "c1" });

            Assert.True(Seen.WaitFor("command c1"));
        }

        [Fact]
        public void Scheduled_tasks_and_housekeeping_run_once_their_interval_has_passed()
        {
            var before = DateTime.UtcNow;
            var container = Start();
            var after = DateTime.UtcNow;
            var scheduler = container.Resolve<Scheduler>();
            var queue = container.Resolve<ICommandQueueManager>();
            Func<string, int> runsBy = sentinel =>
            {
                queue.Push(new ProbeCommand { Name = sentinel });
                Assert.True(Seen.WaitFor("command " + sentinel));
                return Seen.Items.Count(i => i == "scheduled");
            };

            var runs = runsBy("s0");
            scheduler.Trigger(before.AddSeconds(59));
            Assert.Equal(runs, runsBy("s1"));
            scheduler.Trigger(after.AddSeconds(61));
            Assert.Equal(runs + 1, runsBy("s2"));
            scheduler.Trigger(after.AddSeconds(62));
            Assert.Equal(runs + 1, runsBy("s3"));
            Assert.DoesNotContain("housekept", Seen.Items);
            scheduler.Trigger(after.AddDays(1).AddSeconds(1));
            Assert.Equal(runs + 2, runsBy("s4"));
            Assert.Contains("housekept", Seen.Items);
        }

        [Fact]
        public void Config_values_persist_across_a_restart()
        {
            var first = Start();
            Assert.Equal("42", first.Resolve<IConfigService>().GetValue("ProbeValue", 42, true));
            Assert.Equal("1", first.Resolve<IConfigService>().GetValue("ProbeDefault", 1));
            first.Resolve<IConfigFileProvider>().SetValue("Helix6BaseUrl", "http://127.0.0.1:8080");
            TestHost.Stop(first);

            var second = Start();
            Assert.Equal("42", second.Resolve<IConfigService>().GetValue("ProbeValue", 7));
            Assert.Equal("2", second.Resolve<IConfigService>().GetValue("ProbeDefault", 2));
            Assert.Equal("http://127.0.0.1:8080", second.Resolve<IConfigFileProvider>().Helix6BaseUrl);
        }

        [Fact]
        public void Licence_checker_grants_no_feature_without_the_dongle()
        {
            var licence = Start().Resolve<ILicenseChecker>();

            Assert.False(licence.CheckFeature(101));
            Assert.False(licence.CheckFeature(Feature.PushBullet));
        }
    }
}
