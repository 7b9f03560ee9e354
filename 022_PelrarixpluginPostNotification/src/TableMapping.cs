/*
 * Registers the PostNotification table for the settings model and links its PlateReader property
 * through PlateReaderId. The plugin calls Map on its start event, before any lookups.
 */
using Marr.Data.Mapping;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.PlateReaders;

namespace Pelrarix.plugin.PostNotification
{
    public static class TableMapping
    {
        private static readonly FluentMappings Mapper = new FluentMappings(true);
        public static void Map()
        {
            Mapper.Entity<PostNotificationModel>()
                    .RegisterModel("PostNotification")
                    .Relationship()
                    .HasOne(m => m.PlateReader, m => m.PlateReaderId);
           
        }
    }
}
