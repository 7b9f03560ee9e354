using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Serializer;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter.Proxies
{
    /// <summary>
    /// The client of the HelixServer web API (and of EvroNor's /api/vxcamera) at the server URL, with the user's API key
    /// in the X-Api-Key header. Searches ask for a page; their filters go as the API reads them: filterKey a JSON list
    /// of names, filterValue a JSON list of the values, each written as JSON.
    /// </summary>
    public class Helix6Proxy : IHelix6Proxy
    {
        private readonly ISignalRProxy _signalRProxy;
        private readonly Logger _logger;
        private HttpClient _client;

        public Helix6Proxy(ISignalRProxy signalRProxy, Logger logger)
        {
            _signalRProxy = signalRProxy;
            _logger = logger;
        }

        /// <summary>Whether the server takes the API key (it lists the cameras for it); then opens the live connection.</summary>
        public async Task<bool> Connect(string url, string ApiKey)
        {
            var client = new HttpClient { BaseAddress = new Uri(url.TrimEnd('/') + "/") };
            client.DefaultRequestHeaders.Add("X-Api-Key", ApiKey);
            try
            {
                (await client.GetAsync("api/vxcamera").ConfigureAwait(false)).EnsureSuccessStatusCode();
            }
            catch (Exception e)
            {
                _logger.Error(e, "Error connecting with " + url);
                return false;
            }
            _client = client;
            return _signalRProxy.Connect();
        }

        public Task<List<VxCameraResource>> GetCameras()
        {
            return Get<List<VxCameraResource>>("api/vxcamera");
        }

        public Task<List<PlateListResource>> GetLists()
        {
            return Get<List<PlateListResource>>("api/platelist");
        }

        public Task<PagingResource<PlateResource>> GetPlates(int cameraId, DateTime? dateFrom, DateTime? dateTo, string plateNumber, int pageNumber, AlarmOption alarmOption, AuthOption authOption)
        {
            var filters = new Dictionary<string, object>();
            if (cameraId != 0) filters["camera"] = cameraId;
            if (dateFrom.HasValue) filters["dateFrom"] = dateFrom.Value;
            if (dateTo.HasValue) filters["dateTo"] = dateTo.Value;
            if (plateNumber.IsNotNullOrWhiteSpace()) filters["plate"] = plateNumber;
            if (alarmOption != AlarmOption.Both) filters["alarm"] = alarmOption == AlarmOption.Alarm;
            if (authOption != AuthOption.Both) filters["status"] = authOption == AuthOption.Auth ? VehicleStatus.OK : VehicleStatus.NoAuth;
            return GetPage<PlateResource>("api/plate", pageNumber, filters);
        }

        /// <summary>The items of a list (of all lists for list 0) whose plate holds the given text.</summary>
        public Task<PagingResource<ListItemResource>> GetListItem(int listId, string plate, int pageNumber)
        {
            var filters = new Dictionary<string, object>();
            if (listId != 0) filters["listIds"] = new[] { listId };
            if (plate.IsNotNullOrWhiteSpace()) filters["plate"] = plate;
            return GetPage<ListItemResource>("api/listitem", pageNumber, filters);
        }

        /// <summary>Creates the item (id 0) or saves its changes.</summary>
        public Task<bool> SaveItem(ListItemResource selectedItem)
        {
            var request = new HttpRequestMessage(selectedItem.Id == 0 ? HttpMethod.Post : HttpMethod.Put, "api/listitem")
            {
                Content = new StringContent(selectedItem.ToJson(), Encoding.UTF8, "application/json")
            };
            return Send(request);
        }

        public Task<bool> DeleteItem(ListItemResource selectedItem)
        {
            return Send(new HttpRequestMessage(HttpMethod.Delete, "api/listitem/" + selectedItem.Id));
        }

        private Task<PagingResource<T>> GetPage<T>(string path, int page, Dictionary<string, object> filters)
        {
            var query = path + "?page=" + page;
            if (filters.Count > 0)
            {
                query += "&filterKey=" + Uri.EscapeDataString(filters.Keys.ToJson())
                         + "&filterValue=" + Uri.EscapeDataString(filters.Values.Select(v => v.ToJson()).ToJson());
            }
            return Get<PagingResource<T>>(query);
        }

        private async Task<T> Get<T>(string path)
        {
            var response = await _client.GetAsync(path).ConfigureAwait(false);
            response.EnsureSuccessStatusCode();
            return (await response.Content.ReadAsStringAsync().ConfigureAwait(false)).Deserialize<T>();
        }

        private async Task<bool> Send(HttpRequestMessage request)
        {
            try
            {
                var response = await _client.SendAsync(request).ConfigureAwait(false);
                if (response.IsSuccessStatusCode) return true;
                _logger.Error("{0} {1}: {2} {3}", request.Method, request.RequestUri, (int)response.StatusCode, await response.Content.ReadAsStringAsync().ConfigureAwait(false));
            }
            catch (Exception e)
            {
                _logger.Error(e, "Error sending " + request.RequestUri);
            }
            return false;
        }
    }
}
