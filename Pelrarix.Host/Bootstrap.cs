using System;
using System.IO;
using System.Linq;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.Host
{
    /// <summary>How the program shows a message to its user.</summary>
    public interface IUserAlert
    {
        void Alert(string message);
    }

    /// <summary>The container of the framework's assemblies and of the plug-ins beside the program (Pelrarix.plugin.*.dll).</summary>
    public class MainAppContainerBuilder : ContainerBuilderBase
    {
        private MainAppContainerBuilder(IStartupContext startupContext, string[] assemblies)
            : base(startupContext, assemblies)
        {
        }

        public static IContainer BuildContainer(IStartupContext startupContext)
        {
            var plugins = Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "Pelrarix.plugin.*.dll").Select(Path.GetFileNameWithoutExtension);
            return new MainAppContainerBuilder(startupContext, new[] { "Pelrarix.Host", "Pelrarix.Core", "Pelrarix.Common" }.Concat(plugins).ToArray()).Container;
        }
    }

    public static class Bootstrap
    {
        /// <summary>
        /// Builds the container with the plug-ins, opens the core database, then tells the plug-ins they are loaded and
        /// started, and the application that it has started. A failure that ends the application throws
        /// TerminateApplicationException.
        /// </summary>
        public static void Start(IStartupContext startupContext, IUserAlert userAlert, Action<IContainer> startCallback, Action<IContainer> beforePluginsLoad)
        {
            var container = MainAppContainerBuilder.BuildContainer(startupContext);
            container.Register(userAlert);
            container.Resolve<IAppFolderFactory>().Register();
            DbFactory.RegisterDatabase(container);
            beforePluginsLoad?.Invoke(container);

            var events = container.Resolve<IEventAggregator>();
            events.PublishEvent(new PluginLoadedEvent(container));
            events.PublishEvent(new PluginStartEvent());
            startCallback?.Invoke(container);
            events.PublishEvent(new ApplicationStartedEvent());
        }
    }

    /// <summary>On a shutdown request, tells the plug-ins to stop.</summary>
    public class PluginLifeCycle : IHandle<ApplicationShutdownRequested>
    {
        private readonly IEventAggregator _eventAggregator;

        public PluginLifeCycle(IEventAggregator eventAggregator)
        {
            _eventAggregator = eventAggregator;
        }

        public void Handle(ApplicationShutdownRequested message)
        {
            _eventAggregator.PublishEvent(new PluginStopEvent());
        }
    }
}
