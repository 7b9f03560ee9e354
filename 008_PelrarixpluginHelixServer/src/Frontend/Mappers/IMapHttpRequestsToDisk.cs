using Nancy;
using System.Threading.Tasks;

namespace Pelrarix.plugin.HelixServer.Frontend.Mappers
{
	/// <summary>
	/// Defines an interface for mapping Nancy http requests to files on disk.
	/// </summary>
	public interface IMapHttpRequestsToDisk
	{
		/// <summary>
		/// Converts the url into a file system path
		/// </summary>
		/// <param name="resourceUrl">The requested url</param>
		/// <param name="Context">The Nancy context template</param>
		/// <returns>A valid file path on the operating system</returns>
		Task<string> MapAsync(string resourceUrl, NancyContext Context);

		/// <summary>
		/// Checks if this mapper is able to handle the requested resource
		/// </summary>
		/// <param name="resourceUrl">resource url</param>
		/// <returns>True if this mapper can handle the request, otherwise false</returns>
		bool CanHandle(string resourceUrl);
		Task<Response> GetResponseAsync(string path, NancyContext Context);
	}
}
