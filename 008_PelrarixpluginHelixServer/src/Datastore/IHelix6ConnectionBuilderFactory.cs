/*
 * Supplies two ADO.NET connection string builders, one named for Helix6 and one named global.
 */
using System.Data.Common;

namespace Pelrarix.plugin.HelixServer.Datastore
{
	public interface IHelix6ConnectionBuilderFactory
	{
		DbConnectionStringBuilder Helix6ConnectionBuilder { get; }
		DbConnectionStringBuilder GlobalConnectionBuilder { get; }
	}
}
