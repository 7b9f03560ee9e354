using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface IAuthExpressionRepository : IBasicRepository<AuthExpression>, IBasicRepositoryAsync<AuthExpression>
    {
    }
}
