/*
 * Builds the application's dependency container from a fixed set of assembly names; the private
 * constructor leaves the static Build as the only way to create the builder.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;

namespace Pelrarix.OpsCenter
{
    public class PelcoContainerBuilder : ContainerBuilderBase
    {
        private PelcoContainerBuilder(IStartupContext startupContext, string[] assemblies) : base(startupContext, assemblies)
        {
        }

        public static IContainer Build(IStartupContext startupContext)
        {
            var assemblies = new List<string>
            {
                "Pelrarix.OpsCenter",
                "Pelrarix.Common",
                "Pelrarix.Core",
                "Pelrarix.Windows"
            };

            // Only the Container is returned; the builder instance itself is not kept.
            return new PelcoContainerBuilder(startupContext, assemblies.ToArray()).Container;
        }
    }
}
