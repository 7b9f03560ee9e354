using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Aforos
{
    public interface IAforoRepository : IBasicRepository<Aforo>, IBasicRepositoryAsync<Aforo>
    {
    }
}
