/*
 * Messaging event carrying a changed plate, which is fixed when the event is constructed and
 * read-only afterwards.
 */
using Pelrarix.Common.Messaging;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter.Events
{
    public class UpdatePlateEvent : IEvent
    {
        public PlateResource Plate { get; private set; }

        public UpdatePlateEvent(PlateResource resource)
        {
            this.Plate = resource;
        }
    }
}
