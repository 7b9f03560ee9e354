using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.SignalR;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>A REST module whose changes are pushed to the SignalR clients (not written yet).</summary>
    public abstract class PelrarixDinamicRestModule<TResource, TModel> : PelrarixRestModule<TResource>
        where TResource : RestResource, new()
        where TModel : ModelBase, new()
    {
        protected PelrarixDinamicRestModule(IBroadcastSignalRMessage signalRBroadcaster, IAuditService auditService)
            : base(auditService)
        {
        }

        protected Task BroadcastResourceChangeAsync(ModelAction action, int id, List<string> groups)
        {
            throw new NotImplementedException();
        }

        protected Task BroadcastResourceChange(ModelAction action)
        {
            throw new NotImplementedException();
        }

        protected Task BroadcastResourceChange(ModelAction action, TResource resource, List<string> groups)
        {
            throw new NotImplementedException();
        }
    }
}
