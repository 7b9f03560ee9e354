/*
 * Config store keyed by string, extending the shared repository with a lookup by key and an Upsert
 * that inserts or updates a value under a key.
 */
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.HelixConfiguration
{
    public interface IHelixConfigRepository : IBasicRepository<Config>
    {
        Config Get(string key);

        Config Upsert(string key, string value);
    }
}
