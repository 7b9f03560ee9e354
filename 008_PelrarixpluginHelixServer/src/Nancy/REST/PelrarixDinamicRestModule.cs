using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.SignalR;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>A REST module whose changes are pushed to the SignalR clients (all of them, or those of the groups named).</summary>
    public abstract class PelrarixDinamicRestModule<TResource, TModel> : PelrarixRestModule<TResource>
        where TResource : RestResource, new()
        where TModel : ModelBase, new()
    {
        private readonly IBroadcastSignalRMessage _signalRBroadcaster;

        protected PelrarixDinamicRestModule(IBroadcastSignalRMessage signalRBroadcaster, IAuditService auditService)
            : base(auditService)
        {
            _signalRBroadcaster = signalRBroadcaster;
        }

        /// <summary>Pushes the resource as it now stands.</summary>
        protected async Task BroadcastResourceChangeAsync(ModelAction action, int id, List<string> groups)
        {
            var resource = GetResourceByIdAsync != null ? await GetResourceByIdAsync(id).ConfigureAwait(false) : GetResourceById(id);
            await BroadcastResourceChange(action, resource, groups).ConfigureAwait(false);
        }

        /// <summary>Pushes the action alone (no resource) to everyone.</summary>
        protected Task BroadcastResourceChange(ModelAction action)
        {
            return BroadcastResourceChange(action, null, null);
        }

        protected Task BroadcastResourceChange(ModelAction action, TResource resource, List<string> groups)
        {
            return _signalRBroadcaster.BroadcastMessage(new SignalRMessage
            {
                Body = new ResourceChangeMessage<TResource>(resource, action),
                Name = Resource
            }, groups);
        }
    }
}
