/*
 * Carries the alert settings over REST: how often alerts may be sent, the sender details, a
 * subject and body for each alert kind, which images to attach, and two plate-matching distances.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public class AlertConfigResource : RestResource
    {
        /// <summary>
        /// AlertConfigModule rejects negative values here.
        /// </summary>
        public int SecondsBetweenAlerts { get; set; }
        public bool SendEmailAlerts { get; set; }
        public string AlertEmailFromAddress { get; set; }
        public string AlertEmailFromName { get; set; }
        public string BlacklistAlertEmailSubject { get; set; }
        public string BlacklistAlertEmailBody { get; set; }
        public string SpeedAlertEmailSubject { get; set; }
        public string SpeedAlertEmailBody { get; set; }
        public string ProwlingAlertEmailSubject { get; set; }
        public string ProwlingAlertEmailBody { get; set; }
        public string KamikazeAlertEmailSubject { get; set; }
        public string KamikazeAlertEmailBody { get; set; }
        public string TimeInZoneAlertEmailSubject { get; set; }
        public string TimeInZoneAlertEmailBody { get; set; }
        /// <summary>
        /// AlertConfigModule accepts only 0 to 3 here, the same range as
        /// BlacklistLevenshteinDistance.
        /// </summary>
        public int TimeInZonePlateDistance { get; set; }
        public bool AlertEmailHasOcrImage { get; set; }
        public bool AlertEmailHasEnvImages { get; set; }
        public int BlacklistLevenshteinDistance { get; set; }
    }
}
