/*
 * Holds the plugin's login credentials and persists them as JSON through the host. Assigning
 * LoginCredentials or calling Clear publishes LoginCredentialChanged, which Helix6Service handles;
 * Store only writes and publishes nothing.
 */
using Pelco.Phoenix.PluginHostInterfaces;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.OpsCenter.Events;

namespace Pelrarix.OpsCenter
{
    public class PelrarixPluginConfiguration : IPelrarixPluginConfiguration
    {
        private LoginCredentials _loginCredentials;
        private readonly IOCCHost1 _host;
        private readonly IEventAggregator _eventAggregator;

        public LoginCredentials LoginCredentials
        {
            get { return _loginCredentials; }
            set
            {
                _loginCredentials = value;
                _eventAggregator.PublishEvent(new LoginCredentialChanged(_loginCredentials));
            }
        }

        public PelrarixPluginConfiguration(IOCCHost1 host, IEventAggregator eventAggregator)
        {
            _host = host;
            _eventAggregator = eventAggregator;
        }

        /// <summary>
        /// Empties the existing credentials object in place, so LoginCredentials must have been set
        /// first; the emptied values are stored, then announced.
        /// </summary>
        public void Clear()
        {
            _loginCredentials.ApiKey = "";
            _loginCredentials.URL = "";
            _host.StoreCredentials(Json.ToJson(_loginCredentials));
            _eventAggregator.PublishEvent(new LoginCredentialChanged(_loginCredentials));
        }

        public void Store()
        {
            _host.StoreCredentials(Json.ToJson(_loginCredentials));

        }
    }
}
