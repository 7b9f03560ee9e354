/*
 * Holds login credentials, with operations to persist them or clear them.
 */
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter
{
    public interface IPelrarixPluginConfiguration
    {
        LoginCredentials LoginCredentials { get; set; }

        void Store();

        void Clear();
    }
}
