using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Composition;
using Pelrarix.Common.Messaging;
using Pelrarix.Common.TPL;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.Core.Messaging.Events
{
    public interface IHandle<TEvent> where TEvent : IEvent
    {
        void Handle(TEvent message);
    }

    public interface IHandleAsync<TEvent> where TEvent : IEvent
    {
        Task HandleAsync(TEvent message);
    }

    public interface IEventAggregator
    {
        void PublishEvent<TEvent>(TEvent @event) where TEvent : class, IEvent;
    }
}

namespace Pelrarix.Core.Messaging.Commands
{
    public abstract class Command
    {
    }

    public interface IExecute<TCommand> where TCommand : Command
    {
        void Execute(TCommand message, CancellationToken cancellationToken);
    }

    public interface ICommandQueueManager
    {
        void Push<TCommand>(TCommand command) where TCommand : Command;
    }
}

namespace Pelrarix.Core.Messaging
{
    /// <summary>
    /// Hands an event to every class of the application that handles it: the IHandle ones in turn on the
    /// publisher's thread, the IHandleAsync ones on the thread pool. A handler's failure is logged and stops no other.
    /// </summary>
    public class EventAggregator : IEventAggregator
    {
        private readonly IContainer _container;
        private readonly Logger _logger;

        public EventAggregator(IContainer container, Logger logger)
        {
            _container = container;
            _logger = logger;
        }

        public void PublishEvent<TEvent>(TEvent @event) where TEvent : class, IEvent
        {
            foreach (var type in _container.GetImplementations(typeof(IHandle<TEvent>)))
            {
                try
                {
                    ((IHandle<TEvent>)_container.Resolve(type)).Handle(@event);
                }
                catch (Exception e)
                {
                    _logger.Error(e, "{0} failed to handle {1}", type.Name, typeof(TEvent).Name);
                }
            }
            foreach (var type in _container.GetImplementations(typeof(IHandleAsync<TEvent>)))
            {
                Task.Run(() => ((IHandleAsync<TEvent>)_container.Resolve(type)).HandleAsync(@event)).LogExceptions();
            }
        }
    }

    /// <summary>Runs pushed commands one after another on a worker thread, each by every class that executes it.</summary>
    public class CommandQueueManager : ICommandQueueManager, IHandle<ApplicationShutdownRequested>
    {
        private readonly BlockingCollection<Command> _queue = new BlockingCollection<Command>();
        private readonly CancellationTokenSource _cancellation = new CancellationTokenSource();
        private readonly IContainer _container;
        private readonly Logger _logger;

        public CommandQueueManager(IContainer container, Logger logger)
        {
            _container = container;
            _logger = logger;
            new Thread(Work) { IsBackground = true, Name = "CommandQueue" }.Start();
        }

        public void Push<TCommand>(TCommand command) where TCommand : Command
        {
            _queue.Add(command);
        }

        public void Handle(ApplicationShutdownRequested message)
        {
            _queue.CompleteAdding();
            _cancellation.Cancel();
        }

        private void Work()
        {
            foreach (var command in _queue.GetConsumingEnumerable())
            {
                var contract = typeof(IExecute<>).MakeGenericType(command.GetType());
                foreach (var type in _container.GetImplementations(contract).ToList())
                {
                    try
                    {
                        contract.GetMethod("Execute").Invoke(_container.Resolve(type), new object[] { command, _cancellation.Token });
                    }
                    catch (Exception e)
                    {
                        _logger.Error(e.InnerException ?? e, "{0} failed to execute {1}", type.Name, command.GetType().Name);
                    }
                }
            }
        }
    }
}
