using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface ITimeFrameRepository : IBasicRepository<TimeFrame>, IBasicRepositoryAsync<TimeFrame>
    {
    }
}
