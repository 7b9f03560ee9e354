/*
 * Plugin identity contract: a name, a version string and an integer feature number.
 */
namespace Pelrarix.plugin.HelixServer
{
	public interface IHelix6Plugin
	{
		string Name { get; }
		string Version { get; }
		int FeatureNumber { get; }
	}
}
