/*
 * Defines the REST shape of an actuator link and the extension methods that convert it to and from
 * the ActuatorPlateReader model. CameraId and PlateReaderId are copied straight across here. Any
 * translation between camera and plate reader ids happens in the caller.
 */
namespace Pelrarix.plugin.HelixServer.API.Actuators
{
    using System.Collections.Generic;
    using System.Linq;
    using Pelrarix.plugin.Actuators;
    using Pelrarix.plugin.HelixServer.Nancy.REST;

    public class ActuatorLinkResource : RestResource
    {
        public int CameraId { get; set; }
        public List<int> ActuatorsId { get; set; }
        public ActuatorType EventType { get; set; }
    }

    public static class ActuatorLinkMapper
    {
        public static ActuatorLinkResource ToResource(this ActuatorPlateReader model)
        {
            // A null model maps to a null resource rather than throwing.
            if (model == null)
            {
                return null;
            }
            return new ActuatorLinkResource
            {
                ActuatorsId = model.ActuatorIds,
                CameraId = model.PlateReaderId,
                EventType = model.EventType,
                Id = model.Id
            };
        }

        public static ActuatorPlateReader ToModel(this ActuatorLinkResource resource)
        {
            if (resource == null)
            {
                return null;
            }
            return new ActuatorPlateReader
            {
                ActuatorIds = resource.ActuatorsId,
                EventType = resource.EventType,
                Id = resource.Id,
                PlateReaderId = resource.CameraId
            };
        }

        public static List<ActuatorLinkResource> ToResource(this IEnumerable<ActuatorPlateReader> models)
        {
            // Each element goes through the single-item overload, so null models become null
            // entries in the result.
            return models.Select(ToResource).ToList();
        }
    }
}
