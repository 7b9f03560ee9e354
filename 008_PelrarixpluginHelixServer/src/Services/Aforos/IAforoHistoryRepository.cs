/*
 * Async repository of AforoHistory records, plus a synchronous Trim that takes a day count.
 */
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Aforos
{
    public interface IAforoHistoryRepository : IBasicRepositoryAsync<AforoHistory>
    {
        void Trim(int days);
    }
}
