/*
 * Installs a SignalR dependency resolver that also looks types up in the application container. It
 * also registers a JSON serializer built from the shared settings, with compact output and the
 * SignalR contract resolver. The constructor is private, so Register is the only way to create and
 * install it.
 */
using System;
using Microsoft.AspNet.SignalR;
using Newtonsoft.Json;
using Pelrarix.Common.Composition;
using Pelrarix.Common.Serializer;

namespace Pelrarix.plugin.HelixServer.SignalR
{
    public class SignalrDependencyResolver : DefaultDependencyResolver
    {
        private readonly IContainer _container;

        public static void Register(IContainer container)
        {
            GlobalHost.DependencyResolver = new SignalrDependencyResolver(container);
            container.Register(GlobalHost.DependencyResolver);

            //Adding our own contract resolver
            var settings = Json.Settings; //if we bork it, re-use the core settings
            settings.Formatting = Formatting.None; //hepl lower the size of the push messages
            settings.ContractResolver = new SignalRContractResolver();
            // Once this serializer is in the container, GetService returns it for JsonSerializer,
            // because the name Newtonsoft.Json.JsonSerializer does not contain "Microsoft".
            var serializer = JsonSerializer.Create(settings);
            container.Register(serializer);
        }

        private SignalrDependencyResolver(IContainer container)
        {
            _container = container;
        }

        public override object GetService(Type serviceType)
        {
            // SignalR's own types try the built-in registrations first; if that yields null, the
            // lookup goes to the container and finally back to the base resolver.
            if (serviceType.FullName.Contains("Microsoft"))
            {
                var service = base.GetService(serviceType);
                if (service != null) return service;                    
            }

            if (_container.IsTypeRegistered(serviceType)) 
                return _container.Resolve(serviceType);

            return base.GetService(serviceType);
        }
    }
}
