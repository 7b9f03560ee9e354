/*
 * Service layer over the schedule repository. Most methods pass straight through; deletion is
 * guarded so that a schedule still used by a zone cannot be removed. TimeFrameService calls
 * FindScheduleWithTimeFrameAsync for its own in-use check, which makes a chain of delete guards: a
 * time frame is protected by schedules, and a schedule by zones.
 */
using NLog;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public class ScheduleService : IScheduleService
    {
        private readonly Logger _logger;
        private readonly IScheduleRepository _scheduleRepository;
        private readonly IZoneService _zoneService;

        public ScheduleService(IScheduleRepository scheduleRepository, IZoneService zoneService, Logger logger)
        {
            _scheduleRepository = scheduleRepository;
            _zoneService = zoneService;
            _logger = logger;
        }

        public async Task<Schedule> AddAsync(Schedule model)
        {
            return await _scheduleRepository.InsertAsync(model).ConfigureAwait(false);
        }

        public async Task<List<Schedule>> AllAsync()
        {
            return await _scheduleRepository.AllAsync().ConfigureAwait(false);
        }

        /// <summary>
        /// Loads the schedule first and passes its Id to the zone service. Any zone using it aborts
        /// with ModelDeleteNotAllowedException before the delete runs, so the record stays in
        /// place.
        /// </summary>
        public async Task DeleteAsync(int id)
        {
            var schedule = await _scheduleRepository.GetAsync(id).ConfigureAwait(false);

            // Unlike the other calls in this service, this zone lookup is not awaited.
            if (_zoneService.FindZonesWithSchedule(schedule.Id).Any())
            {
                throw new ModelDeleteNotAllowedException(typeof(Zone), id, "Schedule is in use.");
            }

            await _scheduleRepository.DeleteAsync(id).ConfigureAwait(false);
        }

        public async Task<List<Schedule>> FindScheduleWithTimeFrameAsync(int id)
        {
            return await _scheduleRepository.FindScheduleWithTimeFrameAsync(id).ConfigureAwait(false);
        }

        /// <summary>
        /// Fetches several schedules in one call and returns them as the repository's IEnumerable.
        /// </summary>
        public async Task<IEnumerable<Schedule>> GetAsync(List<int> scheduleIds)
        {
            return await _scheduleRepository.GetAsync(scheduleIds).ConfigureAwait(false);
        }

        public async Task<Schedule> GetAsync(int id)
        {
            return await _scheduleRepository.GetAsync(id).ConfigureAwait(false);
        }

        /// <summary>
        /// The paging spec goes to the repository, and the spec it returns is handed back
        /// unchanged.
        /// </summary>
        public async Task<PagingSpec<Schedule>> PagedAsync(PagingSpec<Schedule> arg)
        {
            return await _scheduleRepository.GetPagedAsync(arg).ConfigureAwait(false);
        }

        public async Task<Schedule> UpdateAsync(Schedule schedule)
        {
            return await _scheduleRepository.UpdateAsync(schedule).ConfigureAwait(false);
        }
    }
}
