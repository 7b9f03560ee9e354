/*
 * Database access for audit records: the basic repository operations plus a trim that deletes
 * entries older than a number of days.
 */
using System;
using System.Linq.Expressions;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Audits
{
    public class AuditRepository : BasicRepository<Audit>, IAuditRepository
    {
        public AuditRepository(IHelixDatabase db, IEventAggregator eventAggregator)
            : base(db, eventAggregator)
        {
        }

        public void Trim(int days)
        {
            // The cutoff is midnight UTC of the day that is days before now, so with days 30 on
            // the 31st, entries stamped at or before the 1st 00:00 are deleted.
            var limit = DateTime.UtcNow.AddDays(-days).Date;
            Delete(c => c.Timestamp <= limit);
        }
    }
}
