/*
 * Manages stored users: creation, update, deletion, lookup, paging, and login by password or API
 * key. Passwords are stored as salted PBKDF2 strings and checked with a fallback for older
 * unsalted SHA-256 values. Password login counts failed attempts and disables the account for a
 * configured time once the maximum is reached. A successful login resets those counters and issues
 * a new session cookie. Updates and deletions publish a rights-modified event, and deletions also
 * a user-deleted event. When the API starts with no users at all, a default admin account is
 * created through the same add path.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Disk;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Serializer;
using Pelrarix.Core;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    public class UserService : IUserService, IHandleAsync<APIStartedEvent>
    {
        private readonly IUserRepository _repo;
        private readonly IAppFolderInfo _appFolderInfo;
        private readonly IDiskProvider _diskProvider;
        private readonly IHelixConfigService _configService;
        private readonly Logger _logger;
        private readonly IEventAggregator _eventAggregator;
        private readonly IConfigFileProvider _configFileProvider;
        
        public UserService(IUserRepository repo, Logger logger, IEventAggregator eventAggregator, IAppFolderInfo appFolderInfo, IHelixConfigService configService, IDiskProvider diskProvider, IConfigFileProvider configFileProvider)
        {
            _repo = repo;
            _appFolderInfo = appFolderInfo;
            _diskProvider = diskProvider;
            _configService = configService;
            _eventAggregator = eventAggregator;
            _logger = logger;            
            _configFileProvider = configFileProvider;
        }

        public async Task<User> AddAsync(User user)
        {
            // The reserved name is rejected in any letter case.
            if (user.Username.ToLowerInvariant().Equals("anonymous", StringComparison.InvariantCultureIgnoreCase))            
                throw new InvalidOperationException("Can't create Anonymous user");

            // A new record is built rather than inserting the caller's object. The identifier and
            // API key are fresh GUIDs, the key with dashes removed (32 hex characters). The
            // username is lowercased, the password hashed and the lockout fields reset. Expiry is
            // set to the moment of creation, unlike UpdateAsync, which adds the configured days.
            User DbUser = await _repo.InsertAsync(new User
            {
                Identifier = Guid.NewGuid(),
                Username = user.Username.ToLowerInvariant(),
                Password = HashPassword(user.Password),
                PasswordExpirationDate = DateTime.Now,
                ApiKey = Guid.NewGuid().ToString().Replace("-", ""),
                Claims = user.Claims,
                Email = user.Email,
                FirstName = user.FirstName,
                LastName = user.LastName,
                WrongLoginCount = 0,
                DisabledUntil = null,
                Audited = user.Audited,
                Language = user.Language,
                UserId = user.UserId,
                PushbulletApikey = user.PushbulletApikey,
                PushbulletSelectedDevices = user.PushbulletSelectedDevices
            }).ConfigureAwait(false);
            
            return DbUser;

        }

        public async Task<bool> UsernameExistsAsync(string Username)
        {
            return await _repo.UsernameExistsAsync(Username).ConfigureAwait(false);
        }


        public async Task<User> UpdateAsync(User user)
        {
            User OldUser = await GetAsync(user.Id).ConfigureAwait(false);
            // Identifier and username always come from the stored record, and incoming values for
            // them are ignored.
            user.Identifier = OldUser.Identifier;
            user.Username = OldUser.Username; //do not allow to change username
            if (user.Password.IsNullOrWhiteSpace()) //do not change password if blank or not informed
            {
                user.PasswordExpirationDate = OldUser.PasswordExpirationDate;
                user.Password = OldUser.Password;
                user.Cookie = OldUser.Cookie; //keep the user's session
            }
            else
            {
                // A new password gets a fresh hash and an expiry the configured number of days
                // ahead. The cookie keeps whatever value the caller sent.
                user.PasswordExpirationDate = DateTime.Now.AddDays(_configService.PasswordExpirationDays);
                user.Password = HashPassword(user.Password);
            }

            var DbUser = await _repo.UpdateAsync(user).ConfigureAwait(false);
            user = DbUser;            
            
            // Published only after the database update, carrying the single affected id.
            _eventAggregator.PublishEvent(new UsersRightsModifiedEvent(new List<int> { user.Id }));
            return user;
        }        

        /// <summary>A salted PBKDF2 hash of the password, stored as "iterations:salt:hash" (Base64).</summary>
        private static string HashPassword(string password)
        {
            // A new 16-byte random salt on each call means the same password hashes differently
            // each time.
            var salt = new byte[16];
            using (var random = RandomNumberGenerator.Create()) random.GetBytes(salt);
            return HashPassword(password, salt, 10000);
        }

        private static string HashPassword(string password, byte[] salt, int iterations)
        {
            // With 16 salt bytes and 32 hash bytes the Base64 parts are 24 and 44 characters long,
            // for example "10000:" followed by 24 characters, a colon and 44 characters.
            using (var pbkdf2 = new Rfc2898DeriveBytes(password, salt, iterations, HashAlgorithmName.SHA256))
                return iterations + ":" + Convert.ToBase64String(salt) + ":" + Convert.ToBase64String(pbkdf2.GetBytes(32));
        }

        /// <summary>Also takes the unsalted SHA-256 hashes that earlier versions stored.</summary>
        private static bool PasswordMatches(string stored, string password)
        {
            // A value with exactly three colon-separated parts is treated as the PBKDF2 format,
            // and anything else is compared with the plain SHA-256 hash.
            var parts = stored.Split(':');
            if (parts.Length != 3)
                return stored == Core.Security.SHA256Hash(password);
            // Re-hashes with the stored salt and iteration count and compares the whole string, so
            // the iteration prefix must match too.
            return stored == HashPassword(password, Convert.FromBase64String(parts[1]), int.Parse(parts[0]));
        }

        public async Task<User> LoginUserAsync(string username, string password)
        {
            // Looked up by lowercased name, which matches how AddAsync stores usernames.
            User hUser = await _repo.FindUserAsync(username.ToLowerInvariant()).ConfigureAwait(false);
            if (hUser == null)
                return null;

            if (hUser.DisabledUntil != null )
            {                
                // While DisabledUntil, converted to local time, is not yet past, the login fails
                // without changing the failure count.
                if (hUser.DisabledUntil.Value.ToLocalTime() >= DateTime.Now)
                    return null; //disabled...
            }
                       
            if (PasswordMatches(hUser.Password, password))
            {                
                // Success clears the failure count and lock and issues a new session cookie, which
                // LogoutAsync later sets to empty.
                hUser.WrongLoginCount = 0;                
                hUser.DisabledUntil = null;
                hUser.Cookie = Guid.NewGuid();
                var DbUser = await _repo.UpdateAsync(hUser).ConfigureAwait(false);                
                hUser = DbUser;
                return hUser;                
            }
            hUser.WrongLoginCount += 1;
            // With MaximumLoginTries at 3, the third failure sets DisabledUntil to now plus
            // DisableTime minutes. The count is not reset, so after the lock ends the next failure
            // locks the account again.
            if (hUser.WrongLoginCount >= _configService.MaximumLoginTries)
            {
                _logger.Warn("Maximum tries reached, disabling user {0} for {1} minutes",hUser.Username,_configService.DisableTime);
                hUser.DisabledUntil = DateTime.Now.AddMinutes(_configService.DisableTime);                
            }

            
            //Saves WrongLoginCount or DisabledUntil
            var DbUser2 = await _repo.UpdateAsync(hUser).ConfigureAwait(false);
            hUser = DbUser2;
            // A wrong password returns null, as an unknown or disabled user does.
            return null;
        }

        public async Task<User> FindUserAsync(Guid identifier)
        {
            
            {
                var DbUser = await _repo.FindUserAsync(identifier).ConfigureAwait(false);
                return DbUser;
            }            
            
        }

        public async Task<List<User>> AllAsync()
        {            
                IEnumerable<User> DbUsers = await _repo.AllAsync().ConfigureAwait(false);
                return DbUsers.ToList();
            
        }

        public async Task DeleteAsync(int id)
        {
            
            {
                await _repo.DeleteAsync(id).ConfigureAwait(false);                
                // Both events are published only after the delete completes, and an exception from
                // the delete prevents them.
                _eventAggregator.PublishEvent(new UserDeletedEvent(id));
                _eventAggregator.PublishEvent(new UsersRightsModifiedEvent(new List<int> { id }));
                return;
            }
        }

        public async Task HandleAsync(APIStartedEvent message)
        {
            // Runs when the API starts, and only an empty user table leads to the default account.
            List<User> users = await _repo.AllAsync().ConfigureAwait(false);
            //if there is at least one, just return
            if (users.Any())
                return;

            //there is no users, create an admin one
            var admin = new User
            {
                Username = "admin",
                Password = "admin",
                Claims = new List<string> { "Admin" },
                WrongLoginCount = 0,
                Audited = false,
                DisabledUntil = null,
                Language = "en"
            };
            // Going through AddAsync hashes the password and generates the identifier and API key.
            await AddAsync(admin).ConfigureAwait(false);
        }        

        public async Task<PagingSpec<User>> PagedAsync(PagingSpec<User> pagingSpec)
        {
            PagingSpec<User> result = await _repo.GetPagedAsync(pagingSpec).ConfigureAwait(false);
            return result;
        }

        /// <summary>
        /// Applies the same lock check as password login, but does not change counters or issue a
        /// cookie.
        /// </summary>
        public async Task<User> LoginByApiKeyAsync(string apiKey)
        {
            User result = await _repo.FindByApiKeyAsync(apiKey).ConfigureAwait(false);
            if (result == null)
                return null;
            if (result.DisabledUntil.HasValue)
                if (result.DisabledUntil.Value.ToLocalTime() >= DateTime.Now)
                    return null; //disabled...
            return result;
        }

     
        public async Task<List<User>> GetAsync(IEnumerable<int> ids)
        {
            IEnumerable<User> users = await _repo.GetAsync(ids).ConfigureAwait(false);
            return users.ToList();
        }

        public async Task<User> GetAsync(int id)
        {
            User user = await _repo.GetAsync(id).ConfigureAwait(false);
            return user;
        }

        public async Task LogoutAsync(int id)
        {
            try
            {
                User user = await GetAsync(id).ConfigureAwait(false);
                // An empty GUID clears the session. Any failure here, such as a failed lookup, is
                // logged rather than thrown.
                user.Cookie = Guid.Empty;
                await _repo.UpdateAsync(user).ConfigureAwait(false);
            }
            catch (Exception ex)
            {
                _logger.Error(ex,"Error performing logout");
            }
        }
    }

    
}
