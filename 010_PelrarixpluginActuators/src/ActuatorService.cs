/*
 * Exposes create, read, update and delete operations for actuators, plus an existence check. Each
 * call is forwarded straight to IActuatorRepository, and the async ones await with
 * ConfigureAwait(false). ActuatorsPlugin loads each actuator it triggers through GetAsync.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

using NLog;

using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.Actuators
{
    /// <summary>
    /// CRUD contract for actuator records.
    /// </summary>
    public interface IActuatorService
    {
        //------------------------------------------------------
        //
        //  Interface
        //
        //------------------------------------------------------
        Task<Actuator> GetAsync(int id);
        Task UpdateAsync(Actuator model);
        Task<Actuator> AddAsync(Actuator model);
        Task DeleteAsync(int id);
        Task<List<Actuator>> GetAllAsync();
        bool Exists(int id);
    }

    /// <summary>
    ///     This class manages crud operations for <see cref="Actuator" />
    /// </summary>
    public class ActuatorService : IActuatorService
    {
        /// <summary>
        /// Every operation goes through this repository; the aggregator and logger fields are only
        /// assigned.
        /// </summary>
        private readonly IActuatorRepository _actuatorRepository;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;

        /// <summary>
        ///     Default constructor
        /// </summary>
        /// <param name="actuatorRepository">Actuator repository</param>
        /// <param name="eventAggregator">Event aggregator</param>
        /// <param name="logger">Logger</param>
        public ActuatorService(
            IActuatorRepository actuatorRepository,
            IEventAggregator eventAggregator,
            Logger logger)
        {
            _actuatorRepository = actuatorRepository;
            _eventAggregator = eventAggregator;
            _logger = logger;
        }

        //------------------------------------------------------
        //
        //  Methods
        //
        //------------------------------------------------------

        public async Task DeleteAsync(int id)
        {
            // Deletes the actuator with this id through the repository.
            await _actuatorRepository.DeleteAsync(id).ConfigureAwait(false);
        }

        public bool Exists(int id)
        {
            // Synchronous pass-through to the repository's Query.Any check on Id.
            return _actuatorRepository.Exists(id);
        }

        public async Task<List<Actuator>> GetAllAsync()
        {
            // Returns every stored actuator.
            return await _actuatorRepository.AllAsync().ConfigureAwait(false);
        }

        public async Task<Actuator> GetAsync(int id)
        {
            // ActuatorsPlugin blocks on this call and handles a null result and
            // ModelNotFoundException around it.
            return await _actuatorRepository.GetAsync(id).ConfigureAwait(false);
        }

        public async Task<Actuator> AddAsync(Actuator model)
        {
            // Returns the model that the repository's InsertAsync hands back.
            return await _actuatorRepository.InsertAsync(model).ConfigureAwait(false);
        }

        public async Task UpdateAsync(Actuator model)
        {
            // Saves the given actuator through the repository's UpdateAsync.
            await _actuatorRepository.UpdateAsync(model).ConfigureAwait(false);
        }
    }
}
