/*
 * Zone operations with async add, update, delete and paging. Lookups are sync: by id, existence,
 * all zones, zones by schedule id or user id, and child zones.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Zones
{
    public interface IZoneService
    {
        Task<Zone> AddAsync(Zone newZone);

        Task<Zone> UpdateAsync(Zone zone);

        Task DeleteAsync(int id);

        Task<PagingSpec<Zone>> PagedAsync(PagingSpec<Zone> pagingSpec);
        bool Exists(int id);
        List<Zone> FindZonesWithSchedule(int id);
        List<Zone> FindZonesWithUserId(int id);
        Zone Get(int id);
        List<Zone> All();
        /// <summary>
        /// Both child lookups take the parent zone id. The first returns direct children only, and
        /// the second returns all child zones, as their names state.
        /// </summary>
        List<Zone> GetDirectChildZones(int zoneId);
        List<Zone> GetAllChildZones(int zoneId);
    }
}
