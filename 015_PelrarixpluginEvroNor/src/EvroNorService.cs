/*
 * Keeps the plugin settings as a single stored row. GetModel reads that row, and SetModel replaces
 * it by purging every row before inserting the new one.
 */
using System.Linq;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.EvroNor
{
    public interface IEvroNorService
    {
        EvroNorModel GetModel();
        EvroNorModel SetModel(EvroNorModel model);
    }

    public class EvroNorService : IEvroNorService
    {
        private readonly IEvroNorRepository _repo;

        public EvroNorService(IEvroNorRepository repo)
        {
            _repo = repo;
        }
        public EvroNorModel GetModel()
        {
            // SingleOrDefault gives null when no row exists and throws when more than one exists.
            // SetModel's purge before insert keeps the table to one row.
            return _repo.All().SingleOrDefault();
        }

        public EvroNorModel SetModel(EvroNorModel model)
        {
            _repo.Purge();
            return _repo.Insert(model);
        }
    }
}
