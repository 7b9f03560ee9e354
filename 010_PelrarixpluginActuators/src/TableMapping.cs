/*
 * Registers the Actuator and ActuatorPlateReader models with the data mapper under those table
 * names. ActuatorsPlugin calls Map on plugin start.
 */
using Marr.Data.Mapping;
using Pelrarix.Core.Datastore.Extensions;

namespace Pelrarix.plugin.Actuators
{
    public static class TableMapping
    {
        /// <summary>
        /// One mapper is shared by all calls, created with the true flag.
        /// </summary>
        private static readonly FluentMappings Mapper = new FluentMappings(true);

        public static void Map()
        {
            Mapper.Entity<Actuator>().RegisterModel("Actuator");
            Mapper.Entity<ActuatorPlateReader>().RegisterModel("ActuatorPlateReader");
        }
    }
}
