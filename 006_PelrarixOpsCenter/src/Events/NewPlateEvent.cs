/*
 * Messaging event carrying a newly arrived plate, which is fixed when the event is constructed.
 */
using Pelrarix.Common.Messaging;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter.Events
{
    public class NewPlateEvent : IEvent
    {
        public PlateResource Plate { get; private set; }

        public NewPlateEvent(PlateResource resource)
        {
            this.Plate = resource;
        }
    }
}
