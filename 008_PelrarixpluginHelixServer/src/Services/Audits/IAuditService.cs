/*
 * Audit entries are written either with a Nancy request context or as system events, each with
 * optional details and a result. They are read back by id, a page at a time, or all at once.
 */
using Nancy;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Audits
{
    /// <summary>
    /// Outcome stored with an audit event. OK is declared first, so it is the enum value 0 and also
    /// the default result in both Add methods.
    /// </summary>
    public enum MethodResult
    {
        OK,
        NoAuth,
        Fail,
    }

    public interface IAuditService
    {
        /// <summary>
        /// If a caller leaves out action, the compiler passes in the name of the calling member
        /// through CallerMemberName.
        /// </summary>
        void AddEvent(NancyContext context, object details = null, [CallerMemberName]string action = null, MethodResult result = MethodResult.OK);
        void AddSystemEvent(object details = null, [CallerMemberName]string action = null, MethodResult result = MethodResult.OK);

        Task<Audit> GetAsync(int id);
        Task<PagingSpec<Audit>> PagedAsync(PagingSpec<Audit> pagingSpec);
        Task<List<Audit>> AllAsync();
    }
}
