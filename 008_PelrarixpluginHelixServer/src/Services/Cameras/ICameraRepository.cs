using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Cameras
{
    public interface ICameraRepository : INoDeleteBasicRepository<Camera>, IBasicRepositoryAsync<Camera>
    {
    }
}
