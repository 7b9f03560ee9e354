using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using Ninject;
using NLog;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;

namespace Pelrarix.Common
{
    public interface IServiceFactory
    {
        IEnumerable<Type> GetImplementations(Type contractType);
        object Build(Type type);
    }

    public class ServiceFactory : IServiceFactory
    {
        private readonly IContainer _container;

        public ServiceFactory(IContainer container)
        {
            _container = container;
        }

        public IEnumerable<Type> GetImplementations(Type contractType)
        {
            return _container.GetImplementations(contractType);
        }

        public object Build(Type type)
        {
            return _container.Resolve(type);
        }
    }
}

namespace Pelrarix.Common.Composition
{
    public interface IContainer
    {
        void Register<TService, TImplementation>() where TImplementation : TService;
        void Register<T>(T instance);
        void AutoRegisterImplementations<TContract>();
        T Resolve<T>();
        object Resolve(Type type);
        bool IsTypeRegistered(Type type);
        IEnumerable<Type> GetImplementations(Type contractType);
    }

    /// <summary>
    /// The application's container (over Ninject): every class of its assemblies is registered, as a singleton, under
    /// itself and its interfaces; each class that asks for an NLog Logger gets one named after it.
    /// </summary>
    public class Container : IContainer
    {
        private readonly IKernel _kernel = new StandardKernel(new NinjectSettings { LoadExtensions = false });
        private readonly List<Type> _types;

        public Container(IEnumerable<Assembly> assemblies)
        {
            _types = assemblies.SelectMany(a => a.GetTypes())
                .Where(t => t.IsClass && !t.IsAbstract && !t.ContainsGenericParameters && !typeof(Delegate).IsAssignableFrom(t)
                            && !t.IsDefined(typeof(CompilerGeneratedAttribute), false))
                .ToList();
            _kernel.Bind<Logger>().ToMethod(c => LogManager.GetLogger(c.Request.Target?.Member.DeclaringType?.Name ?? "Pelrarix"));
            foreach (var type in _types.Where(t => t.GetInterfaces().Any()))
            {
                _kernel.Bind(type.GetInterfaces().Where(i => !i.ContainsGenericParameters).Concat(new[] { type }).ToArray()).To(type).InSingletonScope();
            }
            _kernel.Rebind<IContainer>().ToConstant(this);
        }

        public void Register<TService, TImplementation>() where TImplementation : TService
        {
            _kernel.Rebind<TService>().To<TImplementation>().InSingletonScope();
        }

        public void Register<T>(T instance)
        {
            _kernel.Rebind<T>().ToConstant(instance);
        }

        public void AutoRegisterImplementations<TContract>()
        {
            foreach (var type in GetImplementations(typeof(TContract)))
            {
                if (!IsTypeRegistered(type)) _kernel.Bind(type).ToSelf();
                if (type != typeof(TContract)) _kernel.Bind(typeof(TContract)).ToMethod(c => c.Kernel.Get(type));
            }
        }

        public T Resolve<T>()
        {
            return _kernel.Get<T>();
        }

        public object Resolve(Type type)
        {
            return _kernel.Get(type);
        }

        public bool IsTypeRegistered(Type type)
        {
            return _kernel.GetBindings(type).Any();
        }

        public IEnumerable<Type> GetImplementations(Type contractType)
        {
            return _types.Where(contractType.IsAssignableFrom);
        }
    }

    /// <summary>
    /// Builds the container over the named assemblies (loaded by name; one that the program does not ship, such as
    /// 006's Pelrarix.Windows, is left out) and registers the startup context.
    /// </summary>
    public abstract class ContainerBuilderBase
    {
        protected ContainerBuilderBase(IStartupContext startupContext, string[] assemblyNames)
        {
            Container = new Container(assemblyNames.Select(Load).Where(a => a != null));
            Container.Register(startupContext);
        }

        private static Assembly Load(string name)
        {
            try
            {
                return Assembly.Load(name);
            }
            catch (System.IO.FileNotFoundException)
            {
                return null;
            }
        }

        public IContainer Container { get; private set; }
    }
}
