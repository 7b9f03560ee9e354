using System;
using System.Collections.Generic;
using NLog;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;

namespace Pelrarix.plugin.HelixServer.Owin
{
    /// <summary>Serves the OWIN application on the URL of the setting Helix6BaseUrl, and announces it once it listens.</summary>
    public class HostController : IHostController
    {
        private readonly IOwinAppFactory _owinAppFactory;
        private readonly IConfigFileProvider _configFileProvider;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;
        private IDisposable _host;

        public HostController(IOwinAppFactory owinAppFactory, IConfigFileProvider configFileProvider, IEventAggregator eventAggregator, Logger logger)
        {
            _owinAppFactory = owinAppFactory;
            _configFileProvider = configFileProvider;
            _eventAggregator = eventAggregator;
            _logger = logger;
        }

        public void StartServer()
        {
            var url = _configFileProvider.Helix6BaseUrl.TrimEnd('/') + "/";
            _host = _owinAppFactory.CreateApp(new List<string> { url });
            _logger.Info("Helix6 API listening on {0}", url);
            _eventAggregator.PublishEvent(new APIStartedEvent());
        }

        public void StopServer()
        {
            _host?.Dispose();
            _host = null;
        }
    }
}
