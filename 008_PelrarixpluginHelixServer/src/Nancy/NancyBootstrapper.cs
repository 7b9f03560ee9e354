using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Nancy;
using Nancy.Bootstrapper;
using Nancy.TinyIoc;
using Pelrarix.Common.Composition;
using Pelrarix.plugin.HelixServer.Nancy.Extensions.Pipelines;

namespace Pelrarix.plugin.HelixServer.Nancy
{
    /// <summary>
    /// The bootstrapper of the plug-in's Nancy host. Nancy builds a new module for each request; what a module
    /// asks for comes from the framework's container (its shared instances). The pipelines registered in the
    /// container are hooked at start.
    /// </summary>
    public class NancyBootstrapper : DefaultNancyBootstrapper
    {
        private readonly IContainer _container;

        public NancyBootstrapper(IContainer container)
        {
            _container = container;
        }

        protected override void ConfigureApplicationContainer(TinyIoCContainer container)
        {
            var dependencies = Modules.SelectMany(m => m.ModuleType.GetConstructors()).SelectMany(c => c.GetParameters()).Select(p => p.ParameterType).Distinct();
            foreach (var type in dependencies)
            {
                container.Register(type, (c, p) => Resolve(type));
            }
        }

        protected override void ApplicationStartup(TinyIoCContainer container, IPipelines pipelines)
        {
            foreach (var type in _container.GetImplementations(typeof(IRegisterNancyPipeline)))
            {
                ((IRegisterNancyPipeline)_container.Resolve(type)).Register(pipelines);
            }
        }

        private object Resolve(Type type)
        {
            if (!type.IsGenericType || type.GetGenericTypeDefinition() != typeof(IEnumerable<>))
            {
                return _container.Resolve(type);
            }
            var itemType = type.GetGenericArguments()[0];
            var items = (IList)Activator.CreateInstance(typeof(List<>).MakeGenericType(itemType));
            foreach (var implementation in _container.GetImplementations(itemType))
            {
                items.Add(_container.Resolve(implementation));
            }
            return items;
        }
    }
}
