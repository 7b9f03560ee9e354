/*
 * Stores Authorization records in the Helix database and finds those that cover a given plate in a
 * given zone at a given moment.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public class AuthorizationRepository : BasicRepository<Authorization>, IAuthorizationRepository
    {
        public AuthorizationRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        public async Task<List<Authorization>> FindAuthorizationAsync(string plate, DateTime date, int zoneId)
        {
            // The plate is upper-cased before comparison, so a match depends on stored plates
            // being upper case too.
            plate = plate.ToUpperInvariant();
            // Both date bounds are strict: a date exactly equal to ActiveFrom or ActiveUntil
            // matches nothing. The zone must appear in ZoneIds.
            return await Query.Where(a => a.Plate == plate && a.ActiveFrom < date && a.ActiveUntil > date && a.ZoneIds.Contains(zoneId))
                              .ToListAsync(30).ConfigureAwait(false);
        }
    }
}
