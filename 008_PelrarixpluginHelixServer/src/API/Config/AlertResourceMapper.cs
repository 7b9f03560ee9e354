/*
 * Copies each alert property declared on AlertConfigResource from the Helix configuration service
 * into a new resource, as an extension method on the service.
 */
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.API.Config
{
    public static class AlertResourceMapper
    {
        /// <summary>
        /// Returns null for a null service instead of throwing, so a failed as-cast in
        /// AlertConfigModule.ToResource passes straight through. Values are read once when it is
        /// called, and later changes to the service do not appear in the returned resource.
        /// </summary>
        public static AlertConfigResource ToResource(this IHelixConfigService model)
        {
            if (model == null) return null;
            // The Id inherited from RestResource is not set here; only configuration values are
            // filled.
            return new AlertConfigResource
            {
                SecondsBetweenAlerts = model.SecondsBetweenAlerts,
                BlacklistAlertEmailBody = model.BlacklistAlertEmailBody,
                SpeedAlertEmailBody = model.SpeedAlertEmailBody,
                SpeedAlertEmailSubject = model.SpeedAlertEmailSubject,
                AlertEmailFromAddress = model.AlertEmailFromAddress,
                AlertEmailFromName = model.AlertEmailFromName,
                AlertEmailHasEnvImages = model.AlertEmailHasEnvImages,
                AlertEmailHasOcrImage = model.AlertEmailHasOcrImage,
                BlacklistAlertEmailSubject = model.BlacklistAlertEmailSubject,
                SendEmailAlerts = model.SendEmailAlerts,
                BlacklistLevenshteinDistance = model.BlacklistLevenshteinDistance,
                ProwlingAlertEmailBody  = model.ProwlingAlertEmailBody,
                ProwlingAlertEmailSubject = model.ProwlingAlertEmailSubject,
                KamikazeAlertEmailBody = model.KamikazeAlertEmailBody,
                KamikazeAlertEmailSubject = model.KamikazeAlertEmailSubject,
                TimeInZoneAlertEmailBody = model.TimeInZoneAlertEmailBody,
                TimeInZoneAlertEmailSubject = model.TimeInZoneAlertEmailSubject,
                TimeInZonePlateDistance = model.TimeInZonePlateDistance
            };
        }
    }
}
