/*
 * Aforo service with synchronous Get, All, AddOne and RemoveOne by id, and asynchronous add,
 * update and delete.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Pelrarix.plugin.HelixServer.Services.Aforos
{
    public interface IAforoService
    {
        Aforo Get(int id);
        List<Aforo> All();
        Task DeleteAsync(int id);
        Task<Aforo> AddAsync(Aforo model);
        Aforo AddOne(int id);
        Aforo RemoveOne(int id);
        Task<Aforo> UpdateAsync(Aforo model);
    }
}
