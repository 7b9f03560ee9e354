/*
 * Ties the listener to the plugin life cycle: a plugin start event starts the TCP listener, and a
 * plugin stop event stops it, blocking until its worker task has finished.
 */
using NLog;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.AlprReader
{
    public class AlprReaderPlugin : IHandle<PluginStartEvent>, IHandle<PluginStopEvent>
    {
        private readonly IAlprReaderListener _listener;
        private readonly Logger _logger;

        public void Handle(PluginStartEvent message)
        {
            this._listener.Start();
        }

        public void Handle(PluginStopEvent message)
        {
            this._listener.Stop();
        }

        public AlprReaderPlugin(IAlprReaderListener listener, Logger logger)
        {
            _listener = listener;
            _logger = logger;
        }
    }
}
