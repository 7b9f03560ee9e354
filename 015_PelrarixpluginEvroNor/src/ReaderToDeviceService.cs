/*
 * Thin service over the reader-to-device repository, with each method passing straight through.
 * The plugin uses it for lookups and start-up updates, and the REST module, which takes the
 * concrete class, uses it for the camera listing.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.EvroNor
{
    public class ReaderToDeviceService : IReaderToDeviceService
    {
        private readonly IReaderToDeviceRepository _repo;

        public ReaderToDeviceService(IReaderToDeviceRepository repo)
        {
            _repo = repo;
        }

        public ReaderToDeviceModel GetByPlateReader(int id)
        {
            return _repo.GetByPlateReader(id);
        }

        public List<ReaderToDeviceModel> All()
        {
            // ToList gives callers a List they can loop over, and one the plugin updates records
            // from during start-up.
            return _repo.All().ToList();
        }
        public ReaderToDeviceModel Update(ReaderToDeviceModel model)
        {
            return _repo.Update(model);
        }

        public void Purge()
        {
            _repo.Purge();
        }

        public ReaderToDeviceModel Insert(ReaderToDeviceModel c)
        {
            return _repo.Insert(c);
        }
    }
}
