using System;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.Services.Audits;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>A module reading and writing one group of settings as a single resource (not written yet).</summary>
    public abstract class PelrarixConfigModule<TResource> : PelrarixRestModule<TResource> where TResource : RestResource, new()
    {
        protected PelrarixConfigModule(IConfigBaseService configService, IAuditService auditService)
            : base(auditService)
        {
        }

        protected virtual TResource ToResource(IConfigBaseService model)
        {
            throw new NotImplementedException();
        }

        protected virtual TResource GetConfig()
        {
            throw new NotImplementedException();
        }

        protected virtual void SaveConfig(TResource resource)
        {
            throw new NotImplementedException();
        }
    }
}
