using System.Linq;
using System.Threading.Tasks;
using Nancy.Security;
using Pelrarix.Core.Configuration;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.Services.Audits;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>
    /// A module reading and writing one group of settings as a single resource (ID 1): GET base[/1] reads it,
    /// PUT base[/1] saves each of its properties that is set, under its name.
    /// </summary>
    public abstract class PelrarixConfigModule<TResource> : PelrarixRestModule<TResource> where TResource : RestResource, new()
    {
        private readonly IConfigBaseService _configService;

        protected PelrarixConfigModule(IConfigBaseService configService, IAuditService auditService)
            : base(auditService)
        {
            _configService = configService;

            GetResourceById = id => GetConfig();
            UpdateResourceAsync = resource =>
            {
                SaveConfig(resource);
                return Task.FromResult(0);
            };
            Get["/"] = x =>
            {
                this.RequiresAnyClaim(GetClaim);
                return GetConfig().AsResponse();
            };
        }

        protected virtual TResource ToResource(IConfigBaseService model)
        {
            return new TResource();
        }

        protected virtual TResource GetConfig()
        {
            var resource = ToResource(_configService);
            resource.Id = 1;
            return resource;
        }

        protected virtual void SaveConfig(TResource resource)
        {
            _configService.SaveConfigDictionary(typeof(TResource).GetProperties()
                .Where(p => p.Name != nameof(RestResource.Id) && p.Name != nameof(RestResource.ResourceName) && p.GetValue(resource, null) != null)
                .ToDictionary(p => p.Name, p => p.GetValue(resource, null)));
        }
    }
}
