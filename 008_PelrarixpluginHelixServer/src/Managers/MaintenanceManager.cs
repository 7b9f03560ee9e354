/*
 * Emails administrators when an active reader camera has gone quiet. Execute runs for each
 * MaintenanceCheckCommand and gathers active users who hold the Admin claim and have an email
 * address. It passes them to CheckCameras, which counts each camera's plates within its grace
 * window and mails all recipients when the count is zero. The sender address is built in
 * Configure, both at construction and after every configuration save.
 */
using System;
using System.Linq;
using System.Net.Mail;
using System.Threading;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Mailing;
using Pelrarix.plugin.HelixServer.Services.Plates;
using NLog;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class MaintenanceManager :
        IExecute<MaintenanceCheckCommand>,
        IHandle<HelixConfigSavedEvent>
    {
        private readonly ICameraService _cameraService;
        /// <summary>
        /// Sender for alert mails; null when no from-address is configured.
        /// </summary>
        private MailAddress _from;
        private readonly IHelixConfigService _helixConfigService;
        private readonly IMailService _mailService;
        private readonly IPlateService _plateService;
        private readonly IUserService _userService;
        private readonly Logger _logger;

        public MaintenanceManager(ICameraService cameraService, IPlateService plateService, IMailService mailService,
            IUserService userService, IHelixConfigService helixConfigService,  Logger logger)
        {
            _cameraService = cameraService;
            _plateService = plateService;
            _mailService = mailService;
            _userService = userService;
            _logger = logger;
            _helixConfigService = helixConfigService;
            Configure();
        }

        private void CheckCameras(System.Collections.Generic.IEnumerable<MailAddress> address)
        {
            // Cameras with GraceHours of 0 or less are never checked.
            var readerCameras =
                _cameraService.All().Where(c => c.Active && c.GraceHours > 0 && c.Type == CameraType.Reader).ToList();

            foreach (var camera in readerCameras)
            {
                // Grace window example: with GraceHours 4 at 12:00 UTC, only plates since 08:00
                // UTC are counted.
                DateTime since = DateTime.UtcNow.AddHours(-camera.GraceHours);
                // The async count is awaited by blocking, which fits the synchronous Execute
                // signature.
                var count = _plateService.CountPlatesSinceByCameraAsync(since, camera.Id).GetAwaiter().GetResult();
                if (count == 0)
                {
                    var subject = string.Format("[Helix-6] Possible disconnection on reader {0} ({1})", camera.Name, camera.Id);
                    var message = string.Format("No read in the last {0} hour(s)", camera.GraceHours);
                    _mailService.SendEmail(_from, subject, message, null, null, address);
                }
            }
        }

        public void Execute(MaintenanceCheckCommand message, CancellationToken cancellationToken)
        {
            try
            {
                // Uses the same blocking pattern. Inactive users and users without an email are
                // dropped before any MailAddress is built.
                var admins =
                    _userService.AllAsync().GetAwaiter().GetResult().Where(
                        s => s.Active && s.Claims.Contains("Admin") && s.Email.IsNotNullOrWhiteSpace()).ToList();
                if (admins.Count() == 0)
                    return;
                // Select is lazy, so each MailAddress is created when the recipients are
                // enumerated. A malformed address throws at that point and is caught below.
                var recipients = admins.Select(s => new MailAddress(s.Email, s.NiceName));
                CheckCameras(recipients);
            }
            catch (Exception e)
            {
                // Any failure, including one from a single camera, ends the whole check and is
                // only logged.
                _logger.Error(e, "Error doing maintenance check");
            }
        }

        public void Handle(HelixConfigSavedEvent message)
        {
            Configure();
        }

        private void Configure()
        {
            var email = _helixConfigService.AlertEmailFromAddress;
            var name = _helixConfigService.AlertEmailFromName;
            _from = email.IsNotNullOrWhiteSpace() ? new MailAddress(email, name) : null;
        }
    }
}
