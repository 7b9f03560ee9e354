/*
 * Caches all zones in memory at construction, keyed by the id as a string. Reads come from that
 * cache, and writes go to the repository before the cache is updated. It enforces hierarchy rules:
 * the parent chain must be at most MAXPARENTS deep, an update may not create a cycle, and a delete
 * is refused while the zone has active cameras or child zones. It publishes
 * UsersRightsModifiedEvent when a zone's user list changes. On UserDeletedEvent it removes the
 * deleted user from every zone.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Services.Cameras;

namespace Pelrarix.plugin.HelixServer.Services.Zones
{
	public class ZoneService : IZoneService,
		IHandleAsync<UserDeletedEvent>
	{
		private readonly IZoneRepository _repo;
		private readonly ICameraService _cameraService;
		private readonly IEventAggregator _eventAggregator;
		private readonly ICached<Zone> _internalCache;
		private readonly Logger _logger;
		/// <summary>
		/// IsValidParent allows up to five ancestors. With a chain of six, the sixth ancestor is
		/// reached at count 6 and the check fails.
		/// </summary>
		private static readonly int MAXPARENTS = 5;

		public ZoneService(IZoneRepository repo, IEventAggregator eventAggregator,
			ICameraService cameraService, ICacheManager cacheManager, Logger logger)
		{
			_repo = repo;
			_cameraService = cameraService;
			_eventAggregator = eventAggregator;
			_internalCache = cacheManager.GetCache<Zone>(GetType());

			_repo.AllAsync().GetAwaiter().GetResult().ForEach(s => _internalCache.Set(s.Id.ToString(), s));
			_logger = logger;
		}

		public async Task<Zone> AddAsync(Zone newZone)
		{
			// Also fails when the parent id names a zone that is not in the cache.
			if (!IsValidParent(newZone))
			{
				throw new ModelCreateNotAllowedException(typeof(Zone), "Too many parent zones");
			}

			var z = await _repo.InsertAsync(newZone).ConfigureAwait(false);
			_internalCache.Set(z.Id.ToString(), z);

			if (z.UserIds.Count > 0)
			{
				_eventAggregator.PublishEvent(new UsersRightsModifiedEvent(z.UserIds));
			}
			return z;
		}

		public async Task<Zone> UpdateAsync(Zone zone)
		{
			// The cached copy is read before saving, so its UserIds still hold the previous rights
			// when compared below.
			var oldZone = _internalCache.Find(zone.Id.ToString());
			if (oldZone == null)
			{
				throw new ModelNotFoundException(typeof(Zone), zone.Id);
			}

			if (!IsValidParent(zone))
			{
				throw new ModelUpdateNotAllowedException(typeof(Zone), oldZone.Id, "Too many parent zones");
			}

			// Needed because IsValidParent walks the cached parents, which still carry this zone's
			// old link. For example, if zone 1 is set under zone 2 while zone 2's parent is 1,
			// that check passes on the old cached zone 1, so this check must catch the cycle.
			if (IsOwnAncestor(zone))
			{
				throw new ModelUpdateNotAllowedException(typeof(Zone), oldZone.Id, "Zone cannot be its own parent or a parent of its parents");
			}

			var z = await _repo.UpdateAsync(zone).ConfigureAwait(false);
			_internalCache.Set(z.Id.ToString(), z);
            // Compares the lists as sets, so reordering or repeating ids alone publishes no event.
            if (!(new HashSet<int>(oldZone.UserIds).SetEquals(z.UserIds)))
			{
				var userRights = oldZone.UserIds;
				// Extends the old zone's own list in place. With old [1,2] and new [2,3], the
				// event receives [1,2,2,3], covering users who lost rights and users who gained
				// them.
				userRights.AddRange(z.UserIds);
				_eventAggregator.PublishEvent(new UsersRightsModifiedEvent(userRights));
			}

			return z;
		}

		private bool IsValidParent(Zone zone, int count = 0)
		{
			if (zone == null)
			{
				return false;
			}

			if (count > MAXPARENTS)
			{
				return false;
			}

			return zone.ParentZoneId == 0 || IsValidParent(_internalCache.Find(zone.ParentZoneId.ToString()), count + 1);
		}

		/// <summary>
		/// Follows parents from the proposed ParentZoneId. The visited set stops the walk if it
		/// meets a loop among the stored zones, and a parent missing from the cache ends it as
		/// false.
		/// </summary>
		private bool IsOwnAncestor(Zone zone)
		{
			var visited = new HashSet<int>();
			var parentId = zone.ParentZoneId;
			while (parentId != 0 && visited.Add(parentId))
			{
				if (parentId == zone.Id)
				{
					return true;
				}
				var parent = _internalCache.Find(parentId.ToString());
				if (parent == null)
				{
					return false;
				}
				parentId = parent.ParentZoneId;
			}
			return false;
		}

		public async Task DeleteAsync(int id)
		{
			var zone = _internalCache.Find(id.ToString());
			if (zone == null)
			{
				throw new ModelNotFoundException(typeof(Zone), id);
			}
			// Only active cameras block a delete; inactive ones do not.
			if (_cameraService.FindByZoneId(zone.Id).Any(c => c.Active))
			{
				throw new ModelDeleteNotAllowedException(typeof(Zone), id, "Zone has active cameras.");
			}
			if (IsAParentZone(zone))
			{
				throw new ModelDeleteNotAllowedException(typeof(Zone), id, "Zone has active subzones.");
			}

			await _repo.DeleteAsync(id).ConfigureAwait(false);

			_internalCache.Remove(id.ToString());
			if (zone.UserIds.Count > 0)
			{
				//raise the rights modified event
				_eventAggregator.PublishEvent(new UsersRightsModifiedEvent(zone.UserIds));
			}
		}

		private bool IsAParentZone(Zone zone)
		{
			// True if any cached zone names this zone as its parent.
			return _internalCache.Values.Any(s => s.ParentZoneId == zone.Id);
		}

		public async Task<PagingSpec<Zone>> PagedAsync(PagingSpec<Zone> pagingSpec)
		{
			return await _repo.GetPagedAsync(pagingSpec).ConfigureAwait(false);
		}

		public bool Exists(int id)
		{
			// Scans the cached values instead of looking up the key, and sees only cached zones.
			return _internalCache.Values.Any(s => s.Id == id);
		}

		public List<Zone> FindZonesWithSchedule(int id)
		{
			return _internalCache.Values.Where(z => z.ScheduleIds.Contains(id)).ToList();
		}

		public List<Zone> FindZonesWithUserId(int id)
		{
			return _internalCache.Values.Where(z => z.UserIds.Contains(id)).ToList();
		}

		/// <summary>
		/// Changes the cached zone objects in place, then saves all of them in one repository call.
		/// That call still runs when no zone held the user.
		/// </summary>
		public async Task HandleAsync(UserDeletedEvent message)
		{
			List<Zone> zonesWithUserId = FindZonesWithUserId(message.UserId);

			zonesWithUserId.ForEach(s =>
			{
				s.UserIds.Remove(message.UserId);
				_internalCache.Set(s.Id.ToString(), s);
			});

			await _repo.UpdateManyAsync(zonesWithUserId).ConfigureAwait(false);
		}

		public Zone Get(int id)
		{
			var c = _internalCache.Find(id.ToString());
			if (c == null)
			{
				throw new ModelNotFoundException(typeof (Zone), id);
			}
			return c;
		}

		public List<Zone> All()
		{
			return _internalCache.Values.ToList();
		}

		public List<Zone> GetDirectChildZones(int zoneId)
		{
			// Passing 0 returns every top-level zone.
			return _internalCache.Values.Where(c => c.ParentZoneId == zoneId).ToList();
		}

		/// <summary>
		/// Collects descendants recursively. The direct children come first, followed by each
		/// child's own subtree in turn. For example, if zone 1 has children 2 and 3, and zone 2 has
		/// child 4, the result is [2,3,4].
		/// </summary>
		public List<Zone> GetAllChildZones(int zoneId)
		{
			var directChildZones = GetDirectChildZones(zoneId);
			if (directChildZones.Count == 0)
			{
				return directChildZones;
			}

			var lastChildren = new List<Zone>();
			foreach (var directChildZone in directChildZones)
			{
				lastChildren.AddRange(GetAllChildZones(directChildZone.Id));
			}
			directChildZones.AddRange(lastChildren);
			return directChildZones;
		}
	}
}
