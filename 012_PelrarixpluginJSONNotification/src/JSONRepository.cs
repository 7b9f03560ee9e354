/*
 * Database access for notification targets, adding a lookup by plate reader on top of the generic
 * asynchronous repository.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Threading.Tasks;
using Marr.Data.QGen;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.JSONNotification
{
    public interface IJSONRepository : IBasicRepositoryAsync<JSONModel>
    {
        Task<List<JSONModel>> FindByPlateReaderId(int ID);
    }

    public class JSONRepository : BasicRepository<JSONModel>, IJSONRepository
    {
        public JSONRepository(IMainDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        /// <summary>
        /// Returns every target whose PlateReaderId equals ID, or an empty list when none match.
        /// </summary>
        public async Task<List<JSONModel>> FindByPlateReaderId(int ID)
        {
            return
                await
                    Query.Where(x => x.PlateReaderId == ID)
                        .ToListAsync(30).ConfigureAwait(false);
        }
    }
}
