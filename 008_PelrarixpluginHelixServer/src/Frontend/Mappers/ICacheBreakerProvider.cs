using System.Threading.Tasks;
namespace Pelrarix.plugin.HelixServer.Frontend.Mappers
{
	/// <summary>
	/// A cache breaker provider is able to alter the read resource url's based on the cache strategy
	/// </summary>
	public interface ICacheBreakerProvider
	{
		/// <summary>
		/// Changes the resource url based based on the cache strategy
		/// </summary>
		/// <param name="resourceUrl">the resource url without cache breaker</param>
		Task<string> AddCacheBreakerToPathAsync(string resourceUrl);
	}
}
