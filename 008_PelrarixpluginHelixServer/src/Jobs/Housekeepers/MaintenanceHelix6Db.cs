/*
 * Housekeeping task whose Clean call vacuums the plugin database through the IHelixDatabase
 * registered when the plugin loads.
 */
using Pelrarix.Core.Housekeeping;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Jobs.Housekeepers
{
    public class MaintenanceHelix6Db : IHousekeepingTask
    {
        private readonly IHelixDatabase _db;

        public MaintenanceHelix6Db(IHelixDatabase db)
        {
            _db = db;
        }

        public void Clean()
        {
            _db.Vacuum();
        }
    }
}
