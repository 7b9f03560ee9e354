/*
 * Gives a typed view of the server settings on top of the shared configuration base. It covers
 * image and plate retention, login limits, auditing, alert emails, SMTP, list encryption and
 * matching thresholds. Most properties can be read and written. ServerApiKey and EncryptPassword
 * declare only a getter, so they cannot be assigned through this interface.
 */
using Pelrarix.Core.Configuration;

namespace Pelrarix.plugin.HelixServer.Services.HelixConfiguration
{
    public interface IHelixConfigService : IConfigBaseService
    {
        string ImagePath { get; set; }
        bool SavePlateImages { get; set; }
        int ImageDaysLimit { get; set; }
        bool ProcessLocalPlateRead { get; set; }
        int PlateDaysLimit { get; set; }
        string ServerApiKey { get; }
        bool ResetApiKey { get; set; }
        int MaximumLoginTries { get; set; }
        int DisableTime { get; set; }
        int AuditDaysLimit { get; set; }
        bool AuditAllUsers { get; set; }
        int AutoLogoutTimer { get; set; }
        int SecondsBetweenAlerts { get; set; }
        bool SendEmailAlerts { get; set; }
        string AlertEmailFromAddress { get; set; }
        string AlertEmailFromName { get; set; }

        /// <summary>
        /// Each alert kind has its own subject and body string pair: blacklist, speed, prowling,
        /// kamikaze and time in zone.
        /// </summary>
        string BlacklistAlertEmailSubject { get; set; }
        string BlacklistAlertEmailBody { get; set; }

        string SpeedAlertEmailSubject { get; set; }
        string SpeedAlertEmailBody { get; set; }

        string ProwlingAlertEmailSubject { get; set; }
        string ProwlingAlertEmailBody { get; set; }

        string KamikazeAlertEmailSubject { get; set; }
        string KamikazeAlertEmailBody { get; set; }

        string TimeInZoneAlertEmailBody { get; set; }
        string TimeInZoneAlertEmailSubject { get; set; }

        int TimeInZonePlateDistance { get; set; }


        bool AlertEmailHasOcrImage { get; set; }

        bool AlertEmailHasEnvImages { get; set; }

        bool SmtpEnableSsl { get; set; }
        int SmtpPort { get; set; }
        string SmtpHost { get; set; }
        int SmtpTimeout { get; set; }

        bool SmtpUseDefaultCredentials { get; set; }
        string SmtpPassword { get; set; }
        string SmtpUsername { get; set; }

        bool EncryptLists { get; set; }
        string EncryptPassword { get; }

        /// <summary>
        /// A Levenshtein distance counts single-character insertions, deletions and substitutions
        /// between two strings. For example, ABC123 and ABC128 are at distance 1, and ABC123 and
        /// AB123 are also at distance 1.
        /// </summary>
        int BlacklistLevenshteinDistance { get; set; }

        int PasswordExpirationDays { get; set; }

        /// <summary>
        /// This is declared long, while the other numeric limits in this interface are int.
        /// </summary>
        long TimeInPlateList { get; set; }

        int AforoDaysLimit { get; set; }
    }
}
