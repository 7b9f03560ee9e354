/*
 * Stores settings as Config key/value rows in the Helix database, adding a lookup by key and an
 * Upsert that either updates the matching row's value or inserts a new row.
 */
using System.Linq;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.HelixConfiguration
{
    public class HelixConfigRepository : BasicRepository<Config>, IHelixConfigRepository
    {
        public HelixConfigRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        public Config Get(string key)
        {
            // The key is matched exactly as passed, so callers lowercase it first; no row gives
            // null, and two rows with the same key make SingleOrDefault throw.
            return Query.Where(c => c.Key == key).ToList().SingleOrDefault();
        }

        public Config Upsert(string key, string value)
        {
            var existing = Get(key);

            if (existing != null)
            {
                existing.Value = value;
                return Update(existing);
            }

            return Insert(new Config { Key = key, Value = value });
        }
    }
}
