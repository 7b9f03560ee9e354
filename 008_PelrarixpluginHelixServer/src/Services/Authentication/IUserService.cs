/*
 * User operations for the server, covering add, update, delete, login by password or API key,
 * logout by id, username existence, paging, and lookups by id, id set or Guid identifier.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    public interface IUserService
    {
        Task<User> AddAsync(User user);
        Task<User> UpdateAsync(User user);
        Task<User> LoginUserAsync(string username, string password);
        Task<User> LoginByApiKeyAsync(string apiKey);
        Task<User> FindUserAsync(Guid identifier);
        Task<List<User>> AllAsync();
        /// <summary>
        /// GetAsync is overloaded. A sequence of ids returns a list of users, while the single-id
        /// form further down returns one User.
        /// </summary>
        Task<List<User>> GetAsync(IEnumerable<int> ids);
        Task DeleteAsync(int id);
        Task<PagingSpec<User>> PagedAsync(PagingSpec<User> pagingSpec);
        Task<bool> UsernameExistsAsync(string Username);
        Task<User> GetAsync(int id);
        Task LogoutAsync(int id);
    }
}
