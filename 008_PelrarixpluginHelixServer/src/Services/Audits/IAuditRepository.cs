/*
 * Audit storage contract that joins the shared sync and async repository operations and adds a
 * Trim that takes a day count.
 */
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Audits
{
    public interface IAuditRepository : IBasicRepository<Audit>, IBasicRepositoryAsync<Audit>
    {
        void Trim(int days);
    }
}
