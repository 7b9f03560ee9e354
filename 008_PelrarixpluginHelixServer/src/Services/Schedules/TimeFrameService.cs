/*
 * Manages TimeFrame records. It seeds three default frames on APIStartedEvent when the table is
 * empty, passes reads and writes to the repository, and refuses to delete a frame that any
 * schedule still references. Seeding depends only on the row count, so edited or deleted defaults
 * are not recreated while at least one frame remains. If every frame has been deleted, the next
 * start seeds all three again.
 */
using Nancy.Extensions;
using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Exceptions;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public class TimeFrameService : ITimeFrameService, IHandleAsync<APIStartedEvent>
    {
        private readonly Logger _logger;
        private readonly ITimeFrameRepository _timeFrameRepository;
        private readonly IScheduleService _scheduleService;

        public TimeFrameService(ITimeFrameRepository timeFrameRepository, IScheduleService scheduleService, Logger logger)
        {
            _timeFrameRepository = timeFrameRepository;
            _scheduleService = scheduleService;
            _logger = logger;
        }

        /// <summary>
        /// Builds new objects on every call. IgnoreYear is true on all three, so their 2000–9999
        /// year range has no effect in IsInside.
        /// </summary>
        private IList<TimeFrame> GetDefaultTimeFrames()
        {
            var allDays = new[]
            {
                DayOfWeek.Sunday,
                DayOfWeek.Monday,
                DayOfWeek.Tuesday,
                DayOfWeek.Wednesday,
                DayOfWeek.Thursday,
                DayOfWeek.Friday,
                DayOfWeek.Saturday
            };
            var workDays = new[] { DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday };
            var months = new[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12 };


            // "Always" accepts every date, since days 1–31 and 00:00–23:59 cover everything.
            // "Office" takes Monday to Friday from 07:00 through 18:59: 18:59 is 1139 and passes,
            // while 19:00 is 1140 and fails. The third frame takes days 1–7 of any month on any
            // weekday.
            return new TimeFrame[] {
                new TimeFrame
                {
                    // Each ToList makes a separate list, so no two frames share a DaysOfWeek or
                    // Months instance.
                    DaysOfWeek = allDays.ToList(),
                    Months = months.ToList(),
                    Description = "Always",
                    IgnoreYear = true,
                    StartYear = 2000,
                    StartDay = 1,
                    StartHour = 0,
                    StartMinute = 0,
                    StopYear = 9999,
                    StopDay = 31,
                    StopHour = 23,
                    StopMinute = 59
                },
                new TimeFrame
                {
                    DaysOfWeek = workDays.ToList(),
                    Months = months.ToList(),
                    Description = "Office",
                    IgnoreYear = true,
                    StartYear = 2000,
                    StartDay = 1,
                    StartHour = 7,
                    StartMinute = 0,
                    StopYear = 9999,
                    StopDay = 31,
                    StopHour = 18,
                    StopMinute =59
                },
                new TimeFrame
                {
                    DaysOfWeek = allDays.ToList(),
                    Months = months.ToList(),
                    Description = "First seven days of each month",
                    IgnoreYear = true,
                    StartYear = 2000,
                    StartDay = 1,
                    StartHour = 0,
                    StartMinute = 0,
                    StopYear = 9999,
                    StopDay = 7,
                    StopHour = 23,
                    StopMinute =59
                }
            };
        }

        public async Task HandleAsync(APIStartedEvent message)
        {
            var count = await _timeFrameRepository.CountAsync().ConfigureAwait(false);
            // Any existing row skips seeding, even if none of the defaults remain.
            if (count != 0) return;

            _logger.Info("Creating default TimeFrames");
            var data = GetDefaultTimeFrames();
            // All three defaults go in together through one InsertManyAsync call.
            await _timeFrameRepository.InsertManyAsync(data).ConfigureAwait(false);
        }

        public async Task<TimeFrame> AddAsync(TimeFrame model)
        {
            return await _timeFrameRepository.InsertAsync(model).ConfigureAwait(false);
        }

        public async Task<TimeFrame> GetAsync(int id)
        {
            return await _timeFrameRepository.GetAsync(id).ConfigureAwait(false);
        }

        public async Task<PagingSpec<TimeFrame>> PagedAsync(PagingSpec<TimeFrame> pagingSpec)
        {
            return await _timeFrameRepository.GetPagedAsync(pagingSpec).ConfigureAwait(false);
        }

        public async Task<List<TimeFrame>> AllAsync()
        {
            return await _timeFrameRepository.AllAsync().ConfigureAwait(false);
        }

        /// <summary>
        /// Loads the frame and searches the schedules by its Id. Any reference throws
        /// ModelDeleteNotAllowedException, so the repository delete runs only when no schedule uses
        /// the frame.
        /// </summary>
        public async Task DeleteAsync(int id)
        {
            var timeFrame = await _timeFrameRepository.GetAsync(id).ConfigureAwait(false);

            var schedules = await _scheduleService.FindScheduleWithTimeFrameAsync(timeFrame.Id).ConfigureAwait(false);

            if (schedules.Any())
            {
                throw new ModelDeleteNotAllowedException(typeof(TimeFrame), id, "TimeFrame is in use.");
            }

            await _timeFrameRepository.DeleteAsync(id).ConfigureAwait(false);
        }

        public async Task<TimeFrame> UpdateAsync(TimeFrame timeFrame)
        {
            return await _timeFrameRepository.UpdateAsync(timeFrame).ConfigureAwait(false);
        }
    }
}
