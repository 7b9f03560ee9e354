using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NLog;
using Pelrarix.Common.Composition;
using Pelrarix.Core.Housekeeping;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.Core.Jobs
{
    public interface ITaskCreator
    {
        List<ScheduledTask> GetDefaultTasks();
    }

    public class ScheduledTask
    {
        /// <summary>Minutes between two runs.</summary>
        public int Interval { get; set; }

        /// <summary>Full name of the command pushed at each run.</summary>
        public string TypeName { get; set; }

        public DateTime LastExecution { get; set; }
    }

    /// <summary>
    /// From the application's start on, pushes the command of each task of every ITaskCreator once its interval
    /// has passed since its last run; it looks every ten seconds.
    /// </summary>
    public class Scheduler : IHandle<ApplicationStartedEvent>, IHandle<ApplicationShutdownRequested>
    {
        private readonly IContainer _container;
        private readonly ICommandQueueManager _commandQueue;
        private readonly Logger _logger;
        private List<ScheduledTask> _tasks = new List<ScheduledTask>();
        private Timer _timer;

        public Scheduler(IContainer container, ICommandQueueManager commandQueue, Logger logger)
        {
            _container = container;
            _commandQueue = commandQueue;
            _logger = logger;
        }

        public void Handle(ApplicationStartedEvent message)
        {
            var now = DateTime.UtcNow;
            _tasks = _container.GetImplementations(typeof(ITaskCreator))
                .SelectMany(t => ((ITaskCreator)_container.Resolve(t)).GetDefaultTasks()).ToList();
            _tasks.ForEach(t => t.LastExecution = now);
            _timer = new Timer(s => Trigger(DateTime.UtcNow), null, TimeSpan.FromSeconds(10), TimeSpan.FromSeconds(10));
        }

        public void Handle(ApplicationShutdownRequested message)
        {
            _timer?.Dispose();
        }

        /// <summary>Pushes the commands of the tasks that are due at the given time.</summary>
        public void Trigger(DateTime now)
        {
            lock (_tasks)
            {
                foreach (var task in _tasks.Where(t => now >= t.LastExecution.AddMinutes(t.Interval)))
                {
                    task.LastExecution = now;
                    var type = _container.GetImplementations(typeof(Command)).FirstOrDefault(t => t.FullName == task.TypeName);
                    if (type == null)
                    {
                        _logger.Warn("No command {0} for a scheduled task", task.TypeName);
                        continue;
                    }
                    _commandQueue.Push((Command)Activator.CreateInstance(type));
                }
            }
        }
    }

    public class CoreTaskCreator : ITaskCreator
    {
        public List<ScheduledTask> GetDefaultTasks()
        {
            return new List<ScheduledTask> { new ScheduledTask { Interval = 24 * 60, TypeName = typeof(HousekeepingCommand).FullName } };
        }
    }
}

namespace Pelrarix.Core.Housekeeping
{
    public interface IHousekeepingTask
    {
        void Clean();
    }

    public class HousekeepingCommand : Command
    {
    }

    /// <summary>Runs every housekeeping task of the application; one failing stops no other.</summary>
    public class Housekeeper : IExecute<HousekeepingCommand>
    {
        private readonly IContainer _container;
        private readonly Logger _logger;

        public Housekeeper(IContainer container, Logger logger)
        {
            _container = container;
            _logger = logger;
        }

        public void Execute(HousekeepingCommand message, CancellationToken cancellationToken)
        {
            foreach (var type in _container.GetImplementations(typeof(IHousekeepingTask)))
            {
                try
                {
                    ((IHousekeepingTask)_container.Resolve(type)).Clean();
                }
                catch (Exception e)
                {
                    _logger.Error(e, "Housekeeping task {0} failed", type.Name);
                }
            }
        }
    }
}
