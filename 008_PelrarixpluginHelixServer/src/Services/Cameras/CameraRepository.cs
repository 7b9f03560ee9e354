/*
 * Provides camera storage on the Helix database through the inherited NoDeleteBasicRepository
 * operations, adding no queries of its own.
 */
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Cameras
{
    public class CameraRepository : NoDeleteBasicRepository<Camera>, ICameraRepository
    {
        public CameraRepository(IHelixDatabase db, IEventAggregator eventAggregator)
            : base(db, eventAggregator)
        {
        }
    }
}
