/*
 * Copies the server settings of the Helix configuration service into a new ServerConfigResource:
 * the API key with ResetApiKey, login lockout, audit retention, logout timer, list encryption,
 * password expiry and TimeInPlateList.
 */
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{    
    public static class ServerConfigMapper
    {
        public static ServerConfigResource ToResource(this IHelixConfigService model)
        {
            // A null service gives a null resource rather than an exception.
            if (model == null) return null;
            return new ServerConfigResource
            {
               ServerApiKey = model.ServerApiKey,
               ResetApiKey = model.ResetApiKey,
               MaximumLoginTries =  model.MaximumLoginTries,
               DisableTime = model.DisableTime,
               AuditDaysLimit = model.AuditDaysLimit,
               AuditAllUsers = model.AuditAllUsers,
               AutoLogoutTimer = model.AutoLogoutTimer,
               EncryptLists = model.EncryptLists,
               PasswordExpirationDays = model.PasswordExpirationDays,
               TimeInPlateList = model.TimeInPlateList
            };
        }
    }
}
