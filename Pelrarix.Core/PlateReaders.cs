using System.Collections.Generic;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.Core.PlateReaders
{
    /// <summary>A plate reader of the core database (table PlateReader).</summary>
    public class PlateReader : ModelBase
    {
        public string Type { get; set; }
        public int Prebuffer { get; set; }
        public int Postbuffer { get; set; }
        public int EnvironmentImagesNumber { get; set; }
    }

    public interface IPlateReaderService
    {
        List<PlateReader> All();
    }

    public class PlateReaderService : IPlateReaderService
    {
        private readonly IPlateReaderRepository _repository;

        public PlateReaderService(IPlateReaderRepository repository)
        {
            _repository = repository;
        }

        public List<PlateReader> All()
        {
            return new List<PlateReader>(_repository.All());
        }
    }

    public interface IPlateReaderRepository : IBasicRepository<PlateReader>
    {
    }

    public class PlateReaderRepository : BasicRepository<PlateReader>, IPlateReaderRepository
    {
        public PlateReaderRepository(IMainDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }
    }
}
