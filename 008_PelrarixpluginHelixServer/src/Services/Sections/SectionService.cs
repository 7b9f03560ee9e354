/*
 * Keeps every section in an in-memory cache keyed by the id as a string. The constructor fills the
 * cache once from the repository. Reads by id, by exit camera or for the full list come from the
 * cache. Writes go to the repository first and then update the cache. Paging skips the cache and
 * queries the repository directly.
 */
#region

using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;

#endregion

namespace Pelrarix.plugin.HelixServer.Services.Sections
{
	public class SectionService : ISectionService
	{
		private readonly Logger _logger;
		private readonly ISectionRepository _sectionRepository;
		private readonly ICached<Section> _internalCache;

		public SectionService(ISectionRepository sectionRepository, ICacheManager cacheManager, Logger logger)
		{
			_sectionRepository = sectionRepository;
			_internalCache = cacheManager.GetCache<Section>(typeof(SectionService));
			// Blocks on the async load during construction. After that, the cache holds what was
			// stored at creation plus only the changes made through this service.
			_sectionRepository.AllAsync().GetAwaiter().GetResult().ForEach(s => _internalCache.Set(s.Id.ToString(), s));
			_logger = logger;
		}

		public async Task<Section> AddAsync(Section model)
		{
			var m = await _sectionRepository.InsertAsync(model).ConfigureAwait(false);
			_internalCache.Set(m.Id.ToString(), m);
			return m;
		}

		public List<Section> FindByExitCameraId(int cameraId)
		{
			// Scans all cached sections one by one. Returns an empty list when no section uses the
			// camera as its exit.
			return _internalCache.Values.Where(s => s.ExitCameraId == cameraId).ToList();
		}

		public Section Get(int id)
		{
			// A missing id throws ModelNotFoundException instead of returning null.
			var o = _internalCache.Find(id.ToString());
			if (o == null)
			{
				throw new ModelNotFoundException(typeof(Section), id);
			}
			return o;
		}

		public List<Section> GetAll()
		{
			return _internalCache.Values.ToList();
		}

		public async Task DeleteAsync(int id)
		{
			await _sectionRepository.DeleteAsync(id).ConfigureAwait(false);
			// The cache entry is removed only after the repository delete completes. If that
			// delete throws, the section stays cached.
			_internalCache.Remove(id.ToString());
		}

		public async Task UpdateAsync(Section model)
		{
			model = await _sectionRepository.UpdateAsync(model).ConfigureAwait(false);
			_internalCache.Set(model.Id.ToString(), model);
		}

		public async Task<PagingSpec<Section>> PagedAsync(PagingSpec<Section> pagingSpec)
		{
			return await _sectionRepository.GetPagedAsync(pagingSpec).ConfigureAwait(false);
		}
	}
}
