/*
 * User storage contract built on the no-delete repository base and the async base. It adds lookups
 * by username, Guid identifier and API key, plus a check for whether a username exists.
 */
using System;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    public interface IUserRepository : INoDeleteBasicRepository<User>, IBasicRepositoryAsync<User>
    {
        /// <summary>
        /// Both FindUserAsync overloads share one name, and the argument type picks between them: a
        /// string looks up by username and a Guid by identifier.
        /// </summary>
        Task<User> FindUserAsync(string username);

        Task<User> FindUserAsync(Guid identifier);

        Task<bool> UsernameExistsAsync(string username);

        Task<User> FindByApiKeyAsync(string apiKey);
    }
}
