using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Zones
{
    public interface IZoneRepository : INoDeleteBasicRepository<Zone>, IBasicRepositoryAsync<Zone>
    {
    }
}
