using System.Collections.Generic;

using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.Actuators
{
    public enum ActuatorType
    {
        Authorized = 1,
        Blacklist = 2
    }

    /// <summary>
    ///     Links a plate reader and an event type to the actuators to trigger
    /// </summary>
    public class ActuatorPlateReader : ModelBase
    {
        public int PlateReaderId { get; set; }
        public List<int> ActuatorIds { get; set; }
        public ActuatorType EventType { get; set; }
    }
}
