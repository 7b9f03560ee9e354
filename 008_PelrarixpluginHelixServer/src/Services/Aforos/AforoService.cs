using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.Services.Aforos
{
    /// <summary>
    /// The counting areas, kept in a cache; their live count never goes below zero and each count stored is kept in
    /// their history for AforoDaysLimit days.
    /// </summary>
    public class AforoService : IAforoService, IExecute<DeleteOldAforoHistoryCommand>
    {
        private readonly IAforoRepository _repo;
        private readonly IAforoHistoryRepository _historyRepo;
        private readonly IHelixConfigService _helixConfigService;
        private readonly ICached<Aforo> _internalCache;
        private readonly Logger _logger;
        private readonly object _countLock = new object();

        public AforoService(IAforoRepository repo, IAforoHistoryRepository historyRepo, IHelixConfigService helixConfigService, ICacheManager cacheManager, Logger logger)
        {
            _repo = repo;
            _historyRepo = historyRepo;
            _helixConfigService = helixConfigService;
            _internalCache = cacheManager.GetCache<Aforo>(GetType());
            _repo.AllAsync().GetAwaiter().GetResult().ForEach(a => _internalCache.Set(a.Id.ToString(), a));
            _logger = logger;
        }

        public Aforo Get(int id)
        {
            var a = _internalCache.Find(id.ToString());
            if (a == null)
            {
                throw new ModelNotFoundException(typeof(Aforo), id);
            }
            return a;
        }

        public List<Aforo> All()
        {
            return _internalCache.Values.ToList();
        }

        public async Task DeleteAsync(int id)
        {
            await _repo.DeleteAsync(id).ConfigureAwait(false);
            _internalCache.Remove(id.ToString());
        }

        public async Task<Aforo> AddAsync(Aforo model)
        {
            var a = await _repo.InsertAsync(model).ConfigureAwait(false);
            _internalCache.Set(a.Id.ToString(), a);
            return a;
        }

        public Aforo AddOne(int id)
        {
            return ChangeCount(id, 1);
        }

        public Aforo RemoveOne(int id)
        {
            return ChangeCount(id, -1);
        }

        public async Task<Aforo> UpdateAsync(Aforo model)
        {
            var a = await _repo.UpdateAsync(model).ConfigureAwait(false);
            _internalCache.Set(a.Id.ToString(), a);
            await AddHistoryAsync(a).ConfigureAwait(false);
            return a;
        }

        private Aforo ChangeCount(int id, int change)
        {
            lock (_countLock)
            {
                var aforo = Get(id);
                aforo.Count = System.Math.Max(0, aforo.Count + change);
                _repo.SetFieldsAsync(aforo, a => a.Count).GetAwaiter().GetResult();
                AddHistoryAsync(aforo).GetAwaiter().GetResult();
                return aforo;
            }
        }

        private Task AddHistoryAsync(Aforo aforo)
        {
            return _historyRepo.InsertAsync(new AforoHistory { AforoId = aforo.Id, Count = aforo.Count, Time = DateTime.UtcNow });
        }

        public void Execute(DeleteOldAforoHistoryCommand message, CancellationToken cancellationToken)
        {
            var days = _helixConfigService.AforoDaysLimit;
            if (days > 0)
                _historyRepo.Trim(days);
        }
    }
}
