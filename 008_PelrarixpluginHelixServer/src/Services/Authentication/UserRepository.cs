using System;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    /// <summary>The users; a deleted user stays in the table, inactive, and is found by none of these.</summary>
    public class UserRepository : NoDeleteBasicRepository<User>, IUserRepository
    {
        public UserRepository(IHelixDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        public async Task<User> FindUserAsync(string username)
        {
            return (await Query.Where(u => u.Username == username && u.Active).ToListAsync().ConfigureAwait(false)).FirstOrDefault();
        }

        /// <summary>The user whose login cookie holds this identifier (a logout empties it).</summary>
        public async Task<User> FindUserAsync(Guid identifier)
        {
            return (await Query.Where(u => u.Cookie == identifier && u.Active).ToListAsync().ConfigureAwait(false)).FirstOrDefault();
        }

        public async Task<bool> UsernameExistsAsync(string username)
        {
            return await FindUserAsync(username.ToLowerInvariant()).ConfigureAwait(false) != null;
        }

        public async Task<User> FindByApiKeyAsync(string apiKey)
        {
            return (await Query.Where(u => u.ApiKey == apiKey && u.Active).ToListAsync().ConfigureAwait(false)).FirstOrDefault();
        }
    }
}
