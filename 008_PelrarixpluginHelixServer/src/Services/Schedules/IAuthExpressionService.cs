/*
 * Async AuthExpression operations: get by id, list all, add, update, delete and paging. Add and
 * update each return an AuthExpression.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface IAuthExpressionService
    {
        Task<AuthExpression> GetAsync(int id);
        Task<List<AuthExpression>> AllAsync();
        Task<AuthExpression> AddAsync(AuthExpression model);
        Task<AuthExpression> UpdateAsync(AuthExpression model);
        Task DeleteAsync(int id);

        Task<PagingSpec<AuthExpression>> PagedAsync(PagingSpec<AuthExpression> pagingSpec);
    }
}
