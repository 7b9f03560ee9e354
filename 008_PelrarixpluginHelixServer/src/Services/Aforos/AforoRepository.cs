/*
 * Defines the persisted Aforo record and its repository. The record holds a name, separate
 * entrance and exit camera id lists, a running Count with its ResetTime, a MaxCount limit, and
 * flags with minute and time limits. The repository adds no storage behaviour of its own. Every
 * query and write comes from BasicRepository, which is built on the Helix database and the event
 * aggregator passed to the constructor.
 */
using NLog;
using System.Collections.Generic;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Aforos
{
    public class Aforo : ModelBase
    {
        public string Name { get; set; }
        /// <summary>
        /// These lists have no initializer, so a newly constructed Aforo holds null here until they
        /// are assigned or loaded.
        /// </summary>
        public List<int> EntranceCameraIds { get; set; }
        public List<int> ExitCameraIds { get; set; }
        public int Count { get; set; }
        public System.DateTime ResetTime { get; set; }
        public int MaxCount { get; set; }
        public bool IgnoreCarDirection { get; set; }
        public bool TimeInZoneAlarm { get; set; }
        public int MaxMinutesInZone { get; set; }
        public bool Crosstime { get; set; }
        public int MaxSearchTime { get; set; }
    }

    public class AforoRepository : BasicRepository<Aforo>, IAforoRepository
    {
        private readonly Logger _logger;

        public AforoRepository(Logger logger, IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
            _logger = logger;
        }
    }
}
