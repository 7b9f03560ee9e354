/*
 * Declares the repository contracts for the two stored models and the service contract the plugin
 * uses for reader-to-device records. Lookup by plate reader id is the only query beyond the basic
 * repository operations. EvroNorRepository adds no members; its constructor just passes the
 * database and event aggregator to the base class.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.EvroNor
{
    public interface IReaderToDeviceRepository : IBasicRepository<ReaderToDeviceModel>
    {
        ReaderToDeviceModel GetByPlateReader(int id);
    }

    public interface IEvroNorRepository : IBasicRepository<EvroNorModel>
    {
    }

    public interface IReaderToDeviceService
    {
        /// <summary>
        /// Gives null when no record has this reader id, since the repository implementation uses
        /// FirstOrDefault.
        /// </summary>
        ReaderToDeviceModel GetByPlateReader(int id);
        ReaderToDeviceModel Update(ReaderToDeviceModel model);
        System.Collections.Generic.List<ReaderToDeviceModel> All();
        void Purge();
        ReaderToDeviceModel Insert(ReaderToDeviceModel c);
    }


    public class EvroNorRepository : BasicRepository<EvroNorModel>, IEvroNorRepository
    {
        public EvroNorRepository(IMainDatabase database, IEventAggregator eventAggregator) : base(database, eventAggregator)
        {
        }
    }
}
