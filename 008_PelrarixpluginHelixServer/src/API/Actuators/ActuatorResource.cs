/*
 * REST shape of an actuator. ActuatorResourceMapper copies each property, plus the Id inherited
 * from RestResource, to and from the Actuator model.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Actuators
{
    public class ActuatorResource : RestResource
    {
        public string Description { get; set; }
        public string Type { get; set; }
        public string IP { get; set; }
        public int Port { get; set; }
        public string User { get; set; }
        public string Password { get; set; }
        public int Channel { get; set; }
        public int State { get; set; }
        public int Period { get; set; }
    }
}
