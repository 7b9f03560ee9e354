using Microsoft.AspNet.SignalR.Client;
using NLog;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.OpsCenter.Events;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter.Proxies
{
    /// <summary>
    /// The live connection to the HelixServer (its SignalR persistent connection at &lt;server URL&gt;/signalr): it logs in
    /// with the user's API key, then publishes the plates pushed to it (created: NewPlateEvent, updated: UpdatePlateEvent)
    /// and whether it is connected.
    /// </summary>
    public class SignalRProxy : ISignalRProxy
    {
        private readonly IPelrarixPluginConfiguration _config;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;
        private Connection _connection;

        public SignalRProxy(IPelrarixPluginConfiguration config, IEventAggregator eventAggregator, Logger logger)
        {
            _config = config;
            _eventAggregator = eventAggregator;
            _logger = logger;
        }

        /// <summary>Connects (in place of the connection of an earlier login) and logs in.</summary>
        public bool Connect()
        {
            _connection?.Stop();
            _connection = new Connection(_config.LoginCredentials.URL.TrimEnd('/') + "/signalr");
            _connection.Received += OnReceived;
            _connection.StateChanged += change =>
            {
                if (change.NewState == ConnectionState.Connected)
                    _eventAggregator.PublishEvent(new SignalRConnectedEvent());
                else if (change.OldState == ConnectionState.Connected)
                    _eventAggregator.PublishEvent(new SignalRDisconnectedEvent());
            };
            try
            {
                _connection.Start().Wait();
                _connection.Send(new SignalRMessage { Name = "login", Body = new LoginInfo { ApiKey = _config.LoginCredentials.ApiKey } }).Wait();
                return true;
            }
            catch (System.Exception e)
            {
                _logger.Error(e, "Error connecting with SignalR");
                return false;
            }
        }

        private void OnReceived(string data)
        {
            var message = data.Deserialize<SignalRMessage>();
            if (message.Name != "plate") return;
            var change = message.Body.ToJson().Deserialize<ResourceMessage<PlateResource>>();
            if (change.Action == "Created")
                _eventAggregator.PublishEvent(new NewPlateEvent(change.Resource));
            else if (change.Action == "Updated")
                _eventAggregator.PublishEvent(new UpdatePlateEvent(change.Resource));
        }
    }
}
