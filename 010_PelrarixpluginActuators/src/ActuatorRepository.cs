/*
 * Gives actuators the basic sync and async repository operations, plus a check for whether an id
 * is stored.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.Actuators
{
    public interface IActuatorRepository : IBasicRepositoryAsync<Actuator>, IBasicRepository<Actuator>
    {
        bool Exists(int id);
    }

    public class ActuatorRepository : BasicRepository<Actuator>, IActuatorRepository
    {
        public ActuatorRepository(IMainDatabase db, IEventAggregator eventAggregator) : base(db, eventAggregator)
        {
        }

        public bool Exists(int id)
        {
            // True when at least one stored actuator has this Id, otherwise false.
            return Query.Any(s => s.Id == id);
        }
    }
}
