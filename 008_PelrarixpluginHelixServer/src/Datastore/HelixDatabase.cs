/*
 * Wraps a core IDatabase and forwards every member to it unchanged, giving the plugin's database
 * its own IHelixDatabase type so it can be resolved separately.
 */
using System.Threading.Tasks;
using Marr.Data;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Datastore
{
	public class HelixDatabase : IHelixDatabase
	{
		private readonly IDatabase _database;

		public HelixDatabase(IDatabase database)
		{
			_database = database;
		}

		public IDataMapper GetDataMapper()
		{
			return _database.GetDataMapper();
		}

		public System.Version Version { get { return _database.Version; } }
		public void Vacuum()
		{
			_database.Vacuum();
		}
		public async Task VacuumAsync()
		{
			await _database.VacuumAsync().ConfigureAwait(false);
		}
    }
}
