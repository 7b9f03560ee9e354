/*
 * Stores timestamped counts linked to an aforo through AforoId, and removes old ones. Trim deletes
 * every row whose Time is at or before midnight UTC of the day that lies `days` days back.
 */
using NLog;
using System;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Aforos
{
    public class AforoHistory : ModelBase
    {
        public DateTime Time { get; set; }
        public int Count { get; set; }
        public int AforoId { get; set; }
    }

    public class AforoHistoryRepository : BasicRepository<AforoHistory>, IAforoHistoryRepository
    {
        public AforoHistoryRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        public void Trim(int days)
        {
            // .Date cuts the time to midnight. For example, with days = 7 on any hour of day D,
            // the cutoff is 00:00 of D-7, and a row stamped at exactly that instant is deleted
            // too.
            var t = DateTime.UtcNow.AddDays(-days).Date;
            Delete(c => c.Time <= t);
        }
    }
}
