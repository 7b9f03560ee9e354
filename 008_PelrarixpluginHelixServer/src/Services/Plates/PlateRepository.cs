/*
 * Reads, counts, updates and deletes Plate records through the BasicRepository base, whose Query
 * and DataMapper members build the database queries. Most lookups filter on plate number, camera,
 * zone, status or the TakenOn time. Time windows are counted back from DateTime.UtcNow, so their
 * cutoffs are UTC times. CountPlatesSinceByCameraAsync builds its filter from expression pieces
 * that the private AddExpression helper joins with LinqKit. Several queries order and cap their
 * results, so large tables are read in bounded batches.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using NLog;
using System.Threading.Tasks;
using LinqKit;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;
using System.Linq;
using Pelrarix.Common.Extensions;

namespace Pelrarix.plugin.HelixServer.Services.Plates
{
    public class PlateRepository : BasicRepository<Plate>, IPlateRepository
    {
        readonly Logger _logger;

        public PlateRepository(IHelixDatabase db, IEventAggregator eventAggregator, Logger logger) : base(db, eventAggregator)
        {
            _logger = logger;
        }

        /// <summary>
        /// Joins two predicates with LinqKit's Extend using And or Or. If either side is null, the
        /// other is returned as it is, and two nulls give null. This lets callers start from null
        /// and add terms one by one.
        /// </summary>
        private Expression<Func<TModel, bool>> AddExpression<TModel>(Expression<Func<TModel, bool>> oldExpression, Expression<Func<TModel, bool>> newExpression, PredicateOperator op)
        {
            if (oldExpression == null)
            {
                return newExpression;
            }

            if (newExpression == null)
            {
                return oldExpression;
            }

            return oldExpression.Extend(newExpression, op);
        }
        
        public async Task<int> CountPlatesSinceByCameraAsync(DateTime lastReset, int cameraId, params VehicleDirection[] vehicleDirection)
        {
            var combinedExpression = (Expression<Func<Plate, bool>>)(c => c.CameraId == cameraId && c.TakenOn >= lastReset);
            Expression<Func<Plate, bool>> directionsExpression = null;
            // A direction filter is built only when at least one of the four directions is missing
            // from the argument. For {GettingCloser, Stopped} the query becomes CameraId match AND
            // TakenOn >= lastReset AND (Direction == GettingCloser OR Direction == Stopped).
            // Passing all four directions, or none at all, leaves directionsExpression null, so
            // every direction is counted.
            if (!vehicleDirection.Contains(VehicleDirection.Unknown) ||
                !vehicleDirection.Contains(VehicleDirection.GettingCloser) ||
                !vehicleDirection.Contains(VehicleDirection.GettingFarther) ||
                !vehicleDirection.Contains(VehicleDirection.Stopped))
            {
                foreach (var direction in vehicleDirection)
                {
                    directionsExpression = AddExpression(directionsExpression, c => c.Direction == direction, PredicateOperator.Or);
                }
            }
            // A null directionsExpression leaves the camera and time filter unchanged.
            combinedExpression = AddExpression(combinedExpression, directionsExpression, PredicateOperator.And);
            return await Query.Where(combinedExpression).GetRowCountAsync().ConfigureAwait(false);
        }

        public async Task<bool> ExistsAsync(int id)
        {
            // Returns true only when exactly one row has this id; no match gives false.
            return (await DataMapper.Query<Plate>().Where(p => p.Id == id).GetRowCountAsync().ConfigureAwait(false) == 1);
        }

        public async Task<List<Plate>> FindByPlateAndCameraIdInGivenTimeAsync(string plateNumber, int entranceCameraId, int maximumSeconds)
        {
            // The window reaches maximumSeconds back from now. A value of 300 matches plates taken
            // in the last five minutes at this camera.
            var after = DateTime.UtcNow.AddSeconds(-maximumSeconds);
            return await Query.Where(s => s.PlateNumber == plateNumber && s.CameraId == entranceCameraId && s.TakenOn >= after).ToListAsync().ConfigureAwait(false);
        }

        public async Task<List<Plate>> FindByPlateAndCameraIdAndNotExitInGivenTimeAsync(string plateNumber, int entranceCameraId, int maximumSeconds)
        {
            var after = DateTime.UtcNow.AddSeconds(-maximumSeconds);
            // The same window as above, limited further to plates whose HasExit is false.
            return await Query.Where(s => s.PlateNumber == plateNumber && s.CameraId == entranceCameraId && s.HasExit == false && s.TakenOn >= after).ToListAsync().ConfigureAwait(false);
        }

        public async Task<List<Plate>> FindPartialPlatesAsync(string plate)
        {
            // Substring match, so "123" finds any plate number that contains it.
            return await Query.Where(s => s.PlateNumber.Contains(plate)).ToListAsync().ConfigureAwait(false);
        }

        public async Task<List<Plate>> FindPlatesNotSyncAsync()
        {
            // Selects plates that are not yet replicated (ReplicationId 0), or that have an OCR
            // image whose images are not uploaded. Alarm plates come first, then the newest, and
            // at most 1000 are returned per call.
            return await Query.Where(c => c.ReplicationId == 0 || (c.OcrImageId != 0 && c.ImagesUploaded == false)).OrderByDescending(s => s.IsAlarm).ThenByDescending(s => s.TakenOn).Take(1000).ToListAsync().ConfigureAwait(false);
        }

        public List<Plate> FindPrescribedPlates(int prescribedDays)
        {
            var date = DateTime.UtcNow.AddDays(-prescribedDays);
            // Plates still SanctionPending whose TakenOn is at least prescribedDays old, newest
            // first, capped at 10000. This runs synchronously, unlike the other queries.
            return Query.Where(c => c.Status == VehicleStatus.SanctionPending && c.TakenOn <= date).OrderByDescending(s => s.TakenOn).Take(10000).ToList();
        }

        public async Task<List<Plate>> UpdatePendingPlates(string plateNumber, DateTime from, DateTime until, int zoneId, VehicleStatus newStatus)
        {
            // Only SanctionPending plates for this plate number and zone, taken within the
            // inclusive from–until range, are loaded. Their status is changed in memory and then
            // written back in one UpdateManyAsync call. The returned list holds the updated
            // entities.
            var list = await Query.Where(c => c.PlateNumber == plateNumber && c.TakenOn >= from && c.TakenOn <= until && c.ZoneId == zoneId && c.Status == VehicleStatus.SanctionPending).ToListAsync().ConfigureAwait(false);
            list.ForEach(s => s.Status = newStatus);
            await UpdateManyAsync(list).ConfigureAwait(false);
            return list;
        }

        public async Task<List<Plate>> FindPlatesBeforeAsync(DateTime limit)
        {
            // Oldest first, limited through Page(1, 25000), so a caller working through old plates
            // gets them in bounded chunks.
            return await Query.Where(c => c.TakenOn < limit).OrderBy(c => c.TakenOn).Page(1, 25000).ToListAsync(600).ConfigureAwait(false);
        }

        public async Task<Plate> FindPlateAtOrderByDate(int ammount)
        {
            // Plates are sorted by TakenOn ascending, and the single result of Page(ammount, 1) is
            // returned. Null is returned when that page is empty.
            var plates = await Query.OrderBy(c => c.TakenOn).Page(ammount, 1).ToListAsync(600).ConfigureAwait(false);
            return plates.FirstOrDefault();
        }

        public async Task<int> DeletePlatesBeforeAsync(DateTime date)
        {
            // Deletes directly in the database without loading the entities, and returns the count
            // the DataMapper reports.
            return await DataMapper.DeleteAsync<Plate>(x => x.TakenOn < date).ConfigureAwait(false);
        }
    }
}
