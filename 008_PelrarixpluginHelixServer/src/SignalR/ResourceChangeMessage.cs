using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Pelrarix.Core.Datastore.Events;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    /// <summary>The body of a SignalR message telling that a resource changed.</summary>
    public class ResourceChangeMessage<TResource>
    {
        public ResourceChangeMessage(TResource resource, ModelAction action)
        {
            Resource = resource;
            Action = action;
        }

        public TResource Resource { get; private set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public ModelAction Action { get; private set; }
    }
}
