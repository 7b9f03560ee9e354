/*
 * Ties the plugin's web hosting to the plugin lifecycle events it handles through IHandle. On load
 * it registers the Nancy bootstrapper and the SignalR persistent connection type in the container,
 * and the start and stop events then turn the host controller's server on and off.
 */
using NLog;

using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Common.Cache;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.plugin.HelixServer.Nancy;
using Pelrarix.plugin.HelixServer.Owin;
using Pelrarix.plugin.HelixServer.SignalR;

namespace Pelrarix.plugin.HelixServer
{
    public class Helix6Server : IHandle<PluginStartEvent>, IHandle<PluginStopEvent>, IHandle<PluginLoadedEvent>
    {
        private readonly IConfigService _configService;
        private readonly NLog.Logger _logger;
        private readonly IHostController _hostController;
        private readonly IContainer _container;

        public Helix6Server(IStartupContext sc, IConfigFileProvider configFileProvider, IContainer container, IConfigService configService, ICacheManager cacheManager, IHostController hostController, NLog.Logger logger)
        {
            _container = container;
            _logger = logger;
            _configService = configService;
            _hostController = hostController;
        }

        public void Handle(PluginLoadedEvent message)
        {
            // Qualified with global:: because inside this namespace the name Nancy would resolve
            // to the plugin's own Pelrarix.plugin.HelixServer.Nancy namespace.
            _container.Register<global::Nancy.Bootstrapper.INancyBootstrapper, NancyBootstrapper>();
            //register SignalR connection to start dependency resolver
            _container.AutoRegisterImplementations<PelrarixPersistentConnection>();
        }

        public void Handle(PluginStartEvent message)
        {
            // Start and stop each make a single call on the host controller.
            _hostController.StartServer();
        }
        public void Handle(PluginStopEvent message)
        {
            _hostController.StopServer();
        }
    }
}
