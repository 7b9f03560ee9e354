/*
 * Holds the server settings sent over REST, among them the API key, the ResetApiKey flag, lockout
 * and audit limits, and TimeInPlateList as a 64-bit value.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class ServerConfigResource : RestResource
    {
        public string ServerApiKey { get; set; }
        public bool ResetApiKey { get; set; }
        public int MaximumLoginTries { get; set; }
        public int DisableTime { get; set; }
        public int AuditDaysLimit { get; set; }
        public bool AuditAllUsers { get; set; }
        public int AutoLogoutTimer { get; set; }
        public bool EncryptLists { get; set; }
        public int PasswordExpirationDays { get; set; }
        public long TimeInPlateList { get; set; }
    }
}
