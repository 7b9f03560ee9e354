using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;

namespace VxPlatesConfigurer
{
    /// <summary>The framework's container with this program's classes and the services of 008 HelixServer and 015 EvroNor.</summary>
    public class ConfigurerContainerBuilder : ContainerBuilderBase
    {
        public ConfigurerContainerBuilder(IStartupContext startupContext)
            : base(startupContext, new[] { "Pelrarix.Core", "Pelrarix.Common", "Pelrarix.plugin.HelixServer", "Pelrarix.plugin.EvroNor", typeof(Bootstrap).Assembly.GetName().Name })
        {
        }
    }

    public static class Bootstrap
    {
        /// <summary>
        /// Builds the container and opens the databases named by the settings (config.xml in the data folder): the core
        /// one with 015's tables, and 008's own, which 008 opens when told its plug-in is loaded. No plug-in is started.
        /// </summary>
        public static IContainer Start(IStartupContext startupContext)
        {
            var container = new ConfigurerContainerBuilder(startupContext).Container;
            container.Resolve<IAppFolderFactory>().Register();
            DbFactory.RegisterDatabase(container);
            Pelrarix.plugin.EvroNor.TableMapping.Map();
            container.Resolve<IEventAggregator>().PublishEvent(new PluginLoadedEvent(container));
            return container;
        }
    }
}
