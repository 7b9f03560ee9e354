/*
 * Gives stored plate reader to actuator associations the basic repository operations, plus a
 * lookup of every association for one plate reader.
 */
using System.Collections.Generic;

using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.Actuators
{
    public interface IActuatorPlateReaderRepository : IBasicRepository<ActuatorPlateReader>, IBasicRepositoryAsync<ActuatorPlateReader>
    {
        List<ActuatorPlateReader> FindByPlateReaderId(int plateReaderId);
    }

    public class ActuatorPlateReaderRepository : BasicRepository<ActuatorPlateReader>, IActuatorPlateReaderRepository
    {
        public ActuatorPlateReaderRepository(IMainDatabase db, IEventAggregator eventAggregator)
            : base(db, eventAggregator)
        {
        }

        public List<ActuatorPlateReader> FindByPlateReaderId(int plateReaderId)
        {
            // Filters Query on PlateReaderId and returns the matches as a list, which is empty
            // when the reader has no associations.
            return Query.Where(s => s.PlateReaderId == plateReaderId).ToList();
        }
    }
}
