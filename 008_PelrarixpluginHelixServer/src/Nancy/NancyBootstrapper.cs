using Nancy;

namespace Pelrarix.plugin.HelixServer.Nancy
{
    /// <summary>The bootstrapper of the plug-in's Nancy host (Nancy's default one; not yet over the framework's container).</summary>
    public class NancyBootstrapper : DefaultNancyBootstrapper
    {
    }
}
