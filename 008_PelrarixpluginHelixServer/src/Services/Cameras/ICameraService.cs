/*
 * Declares the camera and report type enums and the camera service contract. The contract mixes
 * sync lookups (by id, Alpr id, zone id, all, and existence) with async add, update, delete and
 * paging.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Cameras
{
    /// <summary>
    /// Values start at 0 and follow the declared order, so Reader is the default value. Inserting a
    /// member renumbers every member after it.
    /// </summary>
    public enum CameraType
    {
        Reader,
        Environment
    }

    /// <summary>
    /// Both is declared first, so it is the default value 0 of ReportType.
    /// </summary>
    public enum ReportType
    {
        Both,
        Freeflow,
        Signaled
    }

    public interface ICameraService
    {
        List<Camera> FindByAlprId(int id);
        List<Camera> FindByZoneId(int id);
        Task<PagingSpec<Camera>> PagedAsync(PagingSpec<Camera> pagingSpec);
        Task UpdateAsync(Camera camera);
        Task DeleteAsync(int id);
        Task<Camera> AddAsync(Camera camera);
        Camera Get(int id);
        List<Camera> All();
        bool Exists(int propertyValue);
    }
}
