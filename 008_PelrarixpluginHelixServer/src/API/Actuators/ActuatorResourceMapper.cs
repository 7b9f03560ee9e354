/*
 * Extension methods that copy every Actuator field, Id and Password included, between the domain
 * model and its REST resource. The actuator module calls ToModel before create and update and
 * ToResource after reads. A null input yields null rather than throwing.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.Actuators;

namespace Pelrarix.plugin.HelixServer.API.Actuators
{
    public static class ActuatorResourceMapper
    {
        public static ActuatorResource ToResource(this  Actuator model)
        {
            if (model == null)
            {
                return null;
            }

            return new ActuatorResource
            {
                Channel = model.Channel,
                Description = model.Description,
                Id = model.Id,
                IP = model.IP,
                Password = model.Password,
                Period = model.Period,
                Port = model.Port,
                State = model.State,
                Type = model.Type,
                User = model.User
                
            };
        }

        /// <summary>
        /// Id is carried over, so the update path passes the resource's Id to the service
        /// unchanged.
        /// </summary>
        public static Actuator ToModel(this ActuatorResource resource)
        {
            if (resource == null)
            {
                return null;
            }

            var actuator = new Actuator
            {
                Channel = resource.Channel,
                Description = resource.Description,
                Id = resource.Id,
                IP = resource.IP,
                Password = resource.Password,
                Period = resource.Period,
                Port = resource.Port,
                State = resource.State,
                Type = resource.Type,
                User = resource.User
            };
            return actuator;

        }

        /// <summary>
        /// Maps each element with the single-item ToResource, so a null element becomes a null
        /// entry. A null sequence makes Select throw ArgumentNullException.
        /// </summary>
        public static List<ActuatorResource> ToResource(this IEnumerable<Actuator> models)
        {
            return models.Select(ToResource).ToList();
        }
    }
}
