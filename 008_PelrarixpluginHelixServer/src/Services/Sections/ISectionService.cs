/*
 * Section operations with sync lookups by exit camera id, by id and for all sections. Add, update,
 * delete and paging are async.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Sections
{
    public interface ISectionService
    {
        List<Section> FindByExitCameraId(int cameraId);
        Section Get(int id);
        List<Section> GetAll();
        Task<Section> AddAsync(Section model);
        Task DeleteAsync(int id);
        Task UpdateAsync(Section model);
        Task<PagingSpec<Section>> PagedAsync(PagingSpec<Section> pagingSpec);
    }
}
