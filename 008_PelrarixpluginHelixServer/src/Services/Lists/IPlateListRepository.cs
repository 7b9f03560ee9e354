using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public interface IPlateListRepository : IBasicRepository<PlateList>, IBasicRepositoryAsync<PlateList>
    {
    }
}
