/*
 * Base for API resources, with an Id left out of JSON when it is 0 and a name taken from the type,
 * so CameraResource gives "camera".
 */
using System;
using Newtonsoft.Json;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    public abstract class RestResource
    {
        [JsonProperty(DefaultValueHandling = DefaultValueHandling.Ignore)]
        public int Id { get; set; }

        [JsonIgnore]
        public virtual String ResourceName => this.GetType().Name.ToLower().Replace("resource", "");
    }
}
