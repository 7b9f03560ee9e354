/*
 * Service layer the plugin uses to reach stored notification targets; each method awaits the
 * matching repository call and returns its result unchanged.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Disk;
using Pelrarix.Common.EnvironmentInfo;

namespace Pelrarix.plugin.JSONNotification
{
    public interface IJSONService
    {
        Task<List<JSONModel>> FindByPlateReaderId(int plateReaderId);
        Task<JSONModel> Insert(JSONModel model);
        Task Delete(int id);
    }

    public class JSONService : IJSONService
    {
        private readonly Logger _logger;
        private readonly IJSONRepository _repo;

        public JSONService(IJSONRepository repo, Logger logger)
        {
            _repo = repo;
            _logger = logger;
        }

        public async Task Delete(int id)
        {
            await _repo.DeleteAsync(id).ConfigureAwait(false);
        }

        /// <summary>
        /// Used by JSONPlugin.HandleAsync on every plate read to pick the targets to notify.
        /// </summary>
        public async Task<List<JSONModel>> FindByPlateReaderId(int plateReaderId)
        {
            return await _repo.FindByPlateReaderId(plateReaderId).ConfigureAwait(false);
        }

        /// <summary>
        /// Hands the model to the repository's InsertAsync and passes back the model it returns.
        /// </summary>
        public async Task<JSONModel> Insert(JSONModel model)
        {
            return await _repo.InsertAsync(model).ConfigureAwait(false);
        }
    }
}
