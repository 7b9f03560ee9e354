/*
 * Wraps IActuatorPlateReaderRepository so callers can list, fetch, add, update and delete plate
 * reader to actuator associations. Each method forwards to a single repository call and returns
 * its result unchanged. ActuatorsPlugin uses Any to skip work when no associations exist and
 * GetByPlateReaderId to find the actuators for an event.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

using NLog;

using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;

namespace Pelrarix.plugin.Actuators
{
    /// <summary>
    /// Service contract for the association rows that ActuatorsPlugin reads when a plate event
    /// arrives.
    /// </summary>
    public interface IActuatorPlateReaderService
    {
        //------------------------------------------------------
        //
        //  Interface
        //
        //------------------------------------------------------

        List<ActuatorPlateReader> GetByPlateReaderId(int plateReaderId);
        Task<ActuatorPlateReader> GetByIdAsync(int id);
        Task<List<ActuatorPlateReader>> GetAll();
        Task Update(ActuatorPlateReader model);
        Task<ActuatorPlateReader> AddAsync(ActuatorPlateReader model);
        Task Delete(int id);
        bool Any();
    }

    /// <summary>
    ///     This class manages the associations between a <see cref="Actuator" />
    ///     and a <see cref="PlateReader" />
    /// </summary>
    public class ActuatorPlateReaderService : IActuatorPlateReaderService
    {
        /// <summary>
        /// Every method below forwards to this repository; the aggregator and logger are only
        /// stored.
        /// </summary>
        private readonly IActuatorPlateReaderRepository _actuatorPlateReaderRepository;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;

        /// <summary>
        ///     Default constructor
        /// </summary>
        /// <param name="actuatorPlateReaderRepository">Actuator plate reader repository</param>
        /// <param name="eventAggregator">Event aggregator</param>
        /// <param name="logger">Logger</param>
        public ActuatorPlateReaderService(
            IActuatorPlateReaderRepository actuatorPlateReaderRepository,
            IEventAggregator eventAggregator,
            Logger logger)
        {
            _actuatorPlateReaderRepository = actuatorPlateReaderRepository;
            _eventAggregator = eventAggregator;
            _logger = logger;
        }

        //------------------------------------------------------
        //
        //  Methods
        //
        //------------------------------------------------------

        public async Task Delete(int id)
        {
            // ConfigureAwait(false) keeps the continuation off the caller's synchronization
            // context, and the async methods below use it the same way.
            await _actuatorPlateReaderRepository.DeleteAsync(id).ConfigureAwait(false);
        }

        public async Task<ActuatorPlateReader> AddAsync(ActuatorPlateReader model)
        {
            // Returns the model that the repository's InsertAsync hands back.
            return await _actuatorPlateReaderRepository.InsertAsync(model).ConfigureAwait(false);
        }

        public async Task<List<ActuatorPlateReader>> GetAll()
        {
            // Returns every association row, with no filtering by reader or event type.
            return await _actuatorPlateReaderRepository.AllAsync().ConfigureAwait(false);
        }

        public async Task<ActuatorPlateReader> GetByIdAsync(int id)
        {
            // Returns whatever the repository's GetAsync yields for the id.
            return await _actuatorPlateReaderRepository.GetAsync(id).ConfigureAwait(false);
        }

        public List<ActuatorPlateReader> GetByPlateReaderId(int plateReaderId)
        {
            // Synchronous, so the plate event handlers can call it directly.
            return _actuatorPlateReaderRepository.FindByPlateReaderId(plateReaderId);
        }

        public async Task Update(ActuatorPlateReader model)
        {
            // Saves the given association through the repository's UpdateAsync.
            await _actuatorPlateReaderRepository.UpdateAsync(model).ConfigureAwait(false);
        }

        public bool Any()
        {
            // Counts all rows, so zero rows gives false and one or more gives true.
            return _actuatorPlateReaderRepository.Count() > 0;
        }
    }
}
