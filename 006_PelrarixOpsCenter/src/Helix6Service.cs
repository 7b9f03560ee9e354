/*
 * Gives callers camera, plate and list data through an IHelix6Proxy, and connects that proxy when
 * credentials change. When LoginCredentialChanged arrives, HandleAsync checks the configured
 * credentials and connects with their URL and API key. On success it persists the credentials and
 * announces a valid login. On failure it publishes InvalidLoginCredentialEvent and stores nothing.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.OpsCenter.Events;
using Pelrarix.OpsCenter.Proxies;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter
{
    public class Helix6Service : IHelix6Service, IHandleAsync<LoginCredentialChanged>
    {
        private readonly IPelrarixPluginConfiguration _config;
        private readonly IEventAggregator _eventAggregator;
        private readonly IHelix6Proxy _helix6Proxy;
        private readonly Logger _logger;

        public Helix6Service(IPelrarixPluginConfiguration config, IEventAggregator eventAggregator, IHelix6Proxy helix6proxy, Logger logger)
        {
            _config = config;
            _logger = logger;
            _eventAggregator = eventAggregator;
            _helix6Proxy = helix6proxy;
        }

        /// <summary>
        /// Each data method passes its arguments to the proxy unchanged; ConfigureAwait(false) lets
        /// the continuation run without returning to the caller's synchronization context.
        /// </summary>
        public async Task<bool> DeleteItem(ListItemResource selectedItem)
        {
            return await _helix6Proxy.DeleteItem(selectedItem).ConfigureAwait(false);
        }

        public async Task<List<VxCameraResource>> GetCameras()
        {
            return await _helix6Proxy.GetCameras().ConfigureAwait(false);
        }

        public async Task<PagingResource<ListItemResource>> GetListItem(int listId, string plate, int pageNumber)
        {
            return await _helix6Proxy.GetListItem(listId, plate, pageNumber).ConfigureAwait(false);
        }

        public async Task<List<PlateListResource>> GetLists()
        {
            return await _helix6Proxy.GetLists().ConfigureAwait(false);
        }

        public async Task<PagingResource<PlateResource>> GetPlates(int cameraId, DateTime? dateFrom, DateTime? dateTo, string plateNumber, int pageNumber, AlarmOption alarmOption, AuthOption authOption)
        {
            return await _helix6Proxy.GetPlates(cameraId, dateFrom, dateTo, plateNumber, pageNumber, alarmOption, authOption).ConfigureAwait(false);
        }

        public async Task<bool> SaveItem(ListItemResource selectedItem)
        {
            return await _helix6Proxy.SaveItem(selectedItem).ConfigureAwait(false);
        }

        /// <summary>
        /// Runs when PelrarixPluginConfiguration's LoginCredentials setter or Clear publishes
        /// LoginCredentialChanged; it reads the credentials from _config rather than from the
        /// message.
        /// </summary>
        public async Task HandleAsync (LoginCredentialChanged message)
        {

            if (LoginCredentialHelper.IsNotValid(_config.LoginCredentials))
            {
                _logger.Info("No login info. Showing login screen");
                // true marks credentials that failed the local check, so no connection was tried;
                // the false below marks a connect that was tried and failed.
                _eventAggregator.PublishEvent(new InvalidLoginCredentialEvent(true));
                return;
            }

            var loggedIn = await _helix6Proxy.Connect(_config.LoginCredentials.URL, _config.LoginCredentials.ApiKey).ConfigureAwait(false);

            if (!loggedIn)
            {
                _logger.Error("Login Failed");
                _eventAggregator.PublishEvent(new InvalidLoginCredentialEvent(false));
                return;
            }

            _logger.Info("Loged in VxPlates");

            // Store persists without publishing LoginCredentialChanged, so saving here does not
            // re-enter this handler, as assigning LoginCredentials would.
            _config.Store();

            _eventAggregator.PublishEvent(new ValidLoginCredentialEvent());
        }
    }
}
