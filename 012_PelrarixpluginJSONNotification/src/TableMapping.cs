/*
 * Registers JSONModel under the JSONNotification table and links its PlateReader property to a
 * plate reader through the PlateReaderId column; the plugin's start handler calls Map.
 */
using Marr.Data.Mapping;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Core.PlateReaders;

namespace Pelrarix.plugin.JSONNotification
{
    public static class TableMapping
    {
        private static readonly FluentMappings Mapper = new FluentMappings(true);
        public static void Map()
        {
            Mapper.Entity<JSONModel>()
                .RegisterModel("JSONNotification")
                .Relationship()
                .HasOne(m => m.PlateReader, m => m.PlateReaderId);
        }
    }
}
