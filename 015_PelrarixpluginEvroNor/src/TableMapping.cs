/*
 * Registers the two models with the data mapper under the table names EvroNor and EvroNorDevices.
 * The plugin's start handler calls it before it reads any repository.
 */
using Marr.Data.Mapping;
using Pelrarix.Core.Datastore.Extensions;

namespace Pelrarix.plugin.EvroNor
{
    public static class TableMapping
    {
        /// <summary>
        /// One static mapper instance is shared by every call to Map.
        /// </summary>
        private static readonly FluentMappings Mapper = new FluentMappings(true);

        public static void Map()
        {
            Mapper.Entity<EvroNorModel>().RegisterModel("EvroNor");
            Mapper.Entity<ReaderToDeviceModel>().RegisterModel("EvroNorDevices");

        }
    }
}
