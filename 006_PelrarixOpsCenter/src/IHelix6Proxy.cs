/*
 * Declares the alarm and authorization filters used by plate searches and the proxy contract for a
 * Helix6 back end. A caller connects with a URL and API key, then fetches cameras, plate lists,
 * paged plates filtered by camera, optional date range, plate text and both options, and paged
 * list items, and saves or deletes list items.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter
{
    public enum AlarmOption
    {
        Alarm,
        NoAlarm,
        Both
    }
    public enum AuthOption
    {
        Auth,
        NoAuth,
        Both
    }
}

namespace Pelrarix.OpsCenter.Proxies
{
    public interface IHelix6Proxy
    {
        Task<bool> Connect(string url, string ApiKey);

        Task<List<VxCameraResource>> GetCameras();

        Task<List<PlateListResource>> GetLists();

        Task<PagingResource<PlateResource>> GetPlates(int cameraId, DateTime? dateFrom, DateTime? dateTo, string plateNumber, int pageNumber, AlarmOption alarmOption, AuthOption authOption);

        Task<PagingResource<ListItemResource>> GetListItem(int listId, string plate, int pageNumber);
    
        Task<bool> SaveItem(ListItemResource selectedItem);

        Task<bool> DeleteItem(ListItemResource selectedItem);
    }
}
