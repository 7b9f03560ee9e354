using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Datastore
{
    /// <summary>The plug-in's own database (Helix6), registered by HelixDbFactory.</summary>
    public interface IHelixDatabase : IDatabase
    {
    }
}
