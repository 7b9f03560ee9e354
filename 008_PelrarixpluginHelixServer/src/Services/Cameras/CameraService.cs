using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Cameras
{
    /// <summary>The cameras, deleted ones included (plates keep pointing at them), kept in a cache.</summary>
    public class CameraService : ICameraService
    {
        private readonly ICameraRepository _repo;
        private readonly ICached<Camera> _internalCache;
        private readonly Logger _logger;

        public CameraService(ICameraRepository repo, ICacheManager cacheManager, Logger logger)
        {
            _repo = repo;
            _internalCache = cacheManager.GetCache<Camera>(GetType());
            _repo.AllAsync().GetAwaiter().GetResult().ForEach(c => _internalCache.Set(c.Id.ToString(), c));
            _logger = logger;
        }

        public List<Camera> FindByAlprId(int id)
        {
            return _internalCache.Values.Where(c => c.PlateReaderId == id).ToList();
        }

        public List<Camera> FindByZoneId(int id)
        {
            return _internalCache.Values.Where(c => c.ZoneId == id).ToList();
        }

        public async Task<PagingSpec<Camera>> PagedAsync(PagingSpec<Camera> pagingSpec)
        {
            return await _repo.GetPagedAsync(pagingSpec).ConfigureAwait(false);
        }

        public async Task UpdateAsync(Camera camera)
        {
            var c = await _repo.UpdateAsync(camera).ConfigureAwait(false);
            _internalCache.Set(c.Id.ToString(), await _repo.GetAsync(c.Id).ConfigureAwait(false));
        }

        public async Task DeleteAsync(int id)
        {
            await _repo.DeleteAsync(id).ConfigureAwait(false);
            _internalCache.Set(id.ToString(), await _repo.GetAsync(id).ConfigureAwait(false));
        }

        public async Task<Camera> AddAsync(Camera camera)
        {
            var c = await _repo.InsertAsync(camera).ConfigureAwait(false);
            c = await _repo.GetAsync(c.Id).ConfigureAwait(false);
            _internalCache.Set(c.Id.ToString(), c);
            return c;
        }

        public Camera Get(int id)
        {
            var c = _internalCache.Find(id.ToString());
            if (c == null)
            {
                throw new ModelNotFoundException(typeof(Camera), id);
            }
            return c;
        }

        public List<Camera> All()
        {
            return _internalCache.Values.ToList();
        }

        public bool Exists(int propertyValue)
        {
            return _internalCache.Values.Any(c => c.Id == propertyValue);
        }
    }
}
