/*
 * Stores reader-to-device records and adds a lookup by plate reader id on top of the basic
 * repository.
 */
using System.Linq;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.EvroNor
{
    public class ReaderToDeviceRepository : BasicRepository<ReaderToDeviceModel>, IReaderToDeviceRepository
    {
        public ReaderToDeviceRepository(IMainDatabase database, IEventAggregator eventAggregator) : base(database, eventAggregator)
        {
        }

        public ReaderToDeviceModel GetByPlateReader(int id)
        {
            // ToList runs the query before the pick. If several records share the reader id, the
            // first one returned wins; if none do, the result is null.
            return Query.Where(s => s.PlateReaderId == id).ToList().FirstOrDefault();
        }
    }
}
