using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Sections
{
    public interface ISectionRepository : IBasicRepository<Section>, IBasicRepositoryAsync<Section>
    {
    }
}
