using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Messaging;
using Pelrarix.Core.Housekeeping;
using Pelrarix.Core.Jobs;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.FrameworkProbe
{
    /// <summary>What the probe was handed, in order.</summary>
    public static class Seen
    {
        public static readonly ConcurrentQueue<string> Items = new ConcurrentQueue<string>();

        public static bool WaitFor(string item)
        {
            return SpinWait.SpinUntil(() => Items.Contains(item), TimeSpan.FromSeconds(10));
        }
    }

    /// <summary>Marks its start and stop with files in the data folder.</summary>
    public class ProbePlugin : IHandle<PluginStartEvent>, IHandle<PluginStopEvent>
    {
        private readonly IAppFolderInfo _folders;

        public ProbePlugin(IAppFolderInfo folders)
        {
            _folders = folders;
        }

        public void Handle(PluginStartEvent message)
        {
            File.WriteAllText(Path.Combine(_folders.AppDataFolder, "probe.started"), "");
        }

        public void Handle(PluginStopEvent message)
        {
            File.WriteAllText(Path.Combine(_folders.AppDataFolder, "probe.stopped"), "");
        }
    }

    public class ProbeEvent : IEvent
    {
        public string Name { get; set; }
    }

    public class FailingProbeHandler : IHandle<ProbeEvent>
    {
        public void Handle(ProbeEvent message)
        {
            throw new InvalidOperationException("probe handler fails");
        }
    }

    public class ProbeHandler : IHandle<ProbeEvent>, IHandleAsync<ProbeEvent>
    {
        public void Handle(ProbeEvent message)
        {
            Seen.Items.Enqueue("sync " + message.Name);
        }

        public Task HandleAsync(ProbeEvent message)
        {
            Seen.Items.Enqueue("async " + message.Name);
            return Task.CompletedTask;
        }
    }

    public class ProbeCommand : Command
    {
        public string Name { get; set; }
    }

    public class ProbeScheduledCommand : Command
    {
    }

    public class ProbeExecutor : IExecute<ProbeCommand>, IExecute<ProbeScheduledCommand>
    {
        public void Execute(ProbeCommand message, CancellationToken cancellationToken)
        {
            Seen.Items.Enqueue("command " + message.Name);
        }

        public void Execute(ProbeScheduledCommand message, CancellationToken cancellationToken)
        {
            Seen.Items.Enqueue("scheduled");
        }
    }

    public class ProbeTaskCreator : ITaskCreator
    {
        public List<ScheduledTask> GetDefaultTasks()
        {
            return new List<ScheduledTask> { new ScheduledTask { Interval = 1, TypeName = typeof(ProbeScheduledCommand).FullName } };
        }
    }

    public class ProbeHousekeeping : IHousekeepingTask
    {
        public void Clean()
        {
            Seen.Items.Enqueue("housekept");
        }
    }
}
