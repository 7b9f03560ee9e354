/*
 * Turns detection events into email and Pushbullet alerts. The events are blacklist, speed,
 * prowling, kamikaze and time-in-zone. Each event handler queues one email command and one
 * Pushbullet command, carrying subject and body templates cached from configuration. The two
 * Execute methods later load the plate and pick the recipients: the users of the owning list when
 * the command carries a list item, otherwise the users of the plate's zone. They then send one
 * message per recipient language, with placeholders filled by PrepareContent. The cached settings
 * are loaded in the constructor and reloaded on every HelixConfigSavedEvent.
 */
using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Mail;
using System.Threading;
using System.Threading.Tasks;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Licensing;
using Pelrarix.Common.TPL;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Mailing;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;
using Pelrarix.plugin.HelixServer.Services.Translation;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Services.Alerts
{
    public class AlertService :
         IExecute<SendEmailAlertCommand>,
         IExecute<SendPushbulletAlertCommand>,
        IHandle<HelixConfigSavedEvent>,
        IHandle<BlacklistEvent>,
        IHandle<SpeedEvent>,
        IHandle<ProwlingEvent>,
        IHandle<KamikazeEvent>,
        IHandle<TimeInZoneEvent>
    {
        private readonly IHelixConfigService _helixConfigService;
        private readonly IListItemService _listItemService;
        private readonly Logger _logger;
        private readonly IMailService _mailService;
        private readonly IPlateService _plateService;
        private readonly IUserService _userService;
        private readonly ICommandQueueManager _commandQueue;
        private readonly ICameraService _cameraService;
        private readonly IZoneService _zoneService;
        private readonly IPlateListService _plateListService;
        private readonly Common.Disk.IDiskProvider _diskProvider;
        private readonly IPushbulletService _pushbulletService;

        /// <summary>
        /// These fields are a snapshot taken by Configure. Handlers copy the templates into each
        /// command, so a command keeps the text that was current when its event arrived, even if
        /// the configuration changes before it runs.
        /// </summary>
        private bool _sendAlertEmails;
        private MailAddress _from;
        private string _blacklistSubject;
        private string _blacklistBody;
        private string _speedSubject;
        private string _speedBody;
        private string _prowlingSubject;
        private string _prowlingBody;
        private string _kamikazeSubject;
        private string _kamikazeBody;
        private string _timeInZoneSubject;
        private string _timeInZoneBody;
        private bool _alertEmailHasOcrImage;
        private bool _alertEmailHasEnvImages;
        private readonly ILicenseChecker _licenseChecker;
        private readonly ITranslateService _translateService;

        public AlertService(IPlateService plateService, ILicenseChecker licenseChecker, IListItemService listItemService, IPlateListService plateListService, IHelixConfigService helixConfigService, IMailService mailService, IUserService userService, ICommandQueueManager commandQueue, ICameraService cameraService, IZoneService zoneService, Common.Disk.IDiskProvider diskProvider, IPushbulletService pushbulletService, ITranslateService translateService, Logger logger)
        {
            _translateService = translateService;
            _plateService = plateService;
            _licenseChecker = licenseChecker;
            _logger = logger;
            _listItemService = listItemService;
            _helixConfigService = helixConfigService;
            _mailService = mailService;
            _userService = userService;
            _commandQueue = commandQueue;
            _cameraService = cameraService;
            _zoneService = zoneService;
            _plateListService = plateListService;
            _diskProvider = diskProvider;
            _pushbulletService = pushbulletService;
            // Runs during construction so the templates and the sender address exist before the
            // first event is handled.
            Configure();
        }

        public void Execute(SendEmailAlertCommand message, CancellationToken cancellationToken)
        {
            // The email toggle is checked when the command executes, not when it is queued, so
            // commands already queued follow the current setting.
            if (!_sendAlertEmails)
                return;

            // The async lookups are blocked on because Execute is synchronous.
            // ConfigureAwait(false) keeps the continuation off any captured context.
            var plate = _plateService.GetAsync(message.PlateId).ConfigureAwait(false).GetAwaiter().GetResult();
            IEnumerable<User> users = null;
            ListItem listItem = null;
            // A positive ItemId means a list hit, and of the handlers here only
            // Handle(BlacklistEvent) sets it. In that case recipients are the list's users;
            // otherwise they are the users of the zone where the plate was read.
            if (message.ItemId > 0)
            {
                listItem = _listItemService.GetAsync(message.ItemId).ConfigureAwait(false).GetAwaiter().GetResult();
                var list = _plateListService.Get(listItem.ListId);
                users = _userService.GetAsync(list.UserIds).ConfigureAwait(false).GetAwaiter().GetResult().Where(s => s.Email.IsNotNullOrWhiteSpace());
            }
            else
            {
                var zone = _zoneService.Get(plate.ZoneId);
                users = _userService.GetAsync(zone.UserIds).ConfigureAwait(false).GetAwaiter().GetResult().Where(s => s.Email.IsNotNullOrWhiteSpace());
            }

            // Each distinct language gets its own email, so $direction$ can be translated for that
            // group.
            var languages = users.Select(s => s.Language).Distinct().ToList();

            // Attachments are built once and shared by every per-language email. The OCR image
            // needs the setting, a positive OcrImageId and the file on disk. Each environment
            // image is checked on disk separately, so missing files are skipped rather than
            // breaking the send.
            var attachments = new List<Attachment>();
            if (_alertEmailHasOcrImage && plate.OcrImageId > 0 && _diskProvider.FileExists(plate.OcrImage.Value.Path))
                attachments.Add(new Attachment(plate.OcrImage.Value.Path));
            if (_alertEmailHasEnvImages && plate.EnvImages.Value != null)
                foreach (var image in plate.EnvImages.Value)
                    if (_diskProvider.FileExists(image.Path))
                        attachments.Add(new Attachment(image.Path));

            foreach (var language in languages)
            {
                // Selects this language group's recipients, ignoring case. NiceName becomes the
                // display name when present; otherwise an empty name is used.
                var toAddresses = users.Where(s => s.Email.IsNotNullOrWhiteSpace() && s.Language.Equals(language, StringComparison.InvariantCultureIgnoreCase)).Select(s => new MailAddress(s.Email, s.NiceName.IsNotNullOrWhiteSpace() ? s.NiceName : ""));
                // Subject and body are filled separately. message.Count becomes $hitcount$ only
                // when there is no list item.
                _mailService.SendEmail(_from, PrepareContent(message.Subject, plate, listItem, message.Count, language), PrepareContent(message.Body, plate, listItem, message.Count, language), null, null, toAddresses, attachments);
            }

        }

        /// <summary>
        /// Substitutes fixed $token$ placeholders with plate, camera, zone and list-item values.
        /// Replace is case-sensitive, so templates must use these exact lowercase tokens. A token
        /// with no matching data stays in the text, for example $description$ in a zone alert. The
        /// language only affects $direction$.
        /// </summary>
        private string PrepareContent(string text, Plates.Plate plate, ListItem item, int count, string language)
        {
            var camera = _cameraService.Get(plate.CameraId);
            var zone = _zoneService.Get(plate.ZoneId);

            // The timestamp is converted to the server's local time with its offset. For example,
            // 14:00 UTC on a UTC+02:00 server prints its time part as 16:00:00+02:00.
            var toReturn = text.Replace("$timestamp$", plate.TakenOn.ToLocalTime().ToString("yyyy-MM-ddTHH:mm:sszzz"));
            toReturn = toReturn.Replace("$platenumber$", plate.PlateNumber);
            toReturn = toReturn.Replace("$cameraname$", camera.Name);
            toReturn = toReturn.Replace("$cameraid$", plate.CameraId.ToString());
            // N2 rounds to two decimals using the current culture's separators, so 87.456 becomes
            // 87.46.
            toReturn = toReturn.Replace("$confidence$", string.Format("{0:N2}", plate.Confidence));
            toReturn = toReturn.Replace("$charheight$", string.Format("{0:N2}", plate.AvgDigitsHeight));
            toReturn = toReturn.Replace("$latitude$", plate.Latitude.ToString());
            toReturn = toReturn.Replace("$longitude$", plate.Longitude.ToString());
            toReturn = toReturn.Replace("$speed$", plate.Speed.ToString());
            // The direction's string form is used as the translation key in the recipient's
            // language.
            toReturn = toReturn.Replace("$direction$", _translateService.getString(plate.Direction.ToString(), language));

            // For a list hit, the zone values come from the list's zone. Any exception while
            // reading the list or its zone is swallowed, which leaves $zone$ and $zoneid$ in place
            // while the item fields are still filled. A null Description or Comments removes its
            // token, because string.Replace treats a null replacement as empty.
            if (item != null)
            {
                try
                {
                    var list = _plateListService.Get(item.ListId);
                    toReturn = toReturn.Replace("$zone$", list.Zone.Value.Name);
                    toReturn = toReturn.Replace("$zoneid$", list.ZoneId.ToString());
                }
                catch (Exception)
                {
                }
                toReturn = toReturn.Replace("$description$", item.Description);
                toReturn = toReturn.Replace("$comments$", item.Comments);
                toReturn = toReturn.Replace("$hitcount$", item.HitCount.ToString());
            }
            else
            {
                toReturn = toReturn.Replace("$zone$", zone.Name);
                toReturn = toReturn.Replace("$zoneid$", zone.Id.ToString());
                // For event alerts $hitcount$ is the command's Count. That is the prowling Times
                // value, and 0 for speed, kamikaze and time-in-zone, whose handlers leave Count
                // unset.
                toReturn = toReturn.Replace("$hitcount$", count.ToString());
            }

            return toReturn;
        }

        private void Configure()
        {
            _sendAlertEmails = _helixConfigService.SendEmailAlerts;

            var address = _helixConfigService.AlertEmailFromAddress;
            var name = _helixConfigService.AlertEmailFromName;

            // A blank from-address leaves _from null, and that null is what Execute passes to
            // SendEmail as the sender.
            _from = address.IsNotNullOrWhiteSpace() ? new MailAddress(address, name) : null;

            _blacklistSubject = _helixConfigService.BlacklistAlertEmailSubject;
            _blacklistBody = _helixConfigService.BlacklistAlertEmailBody;

            _speedSubject = _helixConfigService.SpeedAlertEmailSubject;
            _speedBody = _helixConfigService.SpeedAlertEmailBody;

            _prowlingSubject = _helixConfigService.ProwlingAlertEmailSubject;
            _prowlingBody = _helixConfigService.ProwlingAlertEmailBody;

            _kamikazeSubject = _helixConfigService.KamikazeAlertEmailSubject;
            _kamikazeBody = _helixConfigService.KamikazeAlertEmailBody;

            _timeInZoneSubject = _helixConfigService.TimeInZoneAlertEmailSubject;
            _timeInZoneBody = _helixConfigService.TimeInZoneAlertEmailBody;

            _alertEmailHasOcrImage = _helixConfigService.AlertEmailHasOcrImage;
            _alertEmailHasEnvImages = _helixConfigService.AlertEmailHasEnvImages;
        }

        public void Handle(HelixConfigSavedEvent message)
        {
            // Only future events see the new templates; commands already queued keep the ones they
            // were built with.
            Configure();
        }

        public void Handle(BlacklistEvent message)
        {
            // Every event yields both commands. Each Execute decides on its own whether to send:
            // email on the config toggle, Pushbullet on the license.
            var emailCommand = new SendEmailAlertCommand { ItemId = message.ListItemId, PlateId = message.PlateId, Subject = _blacklistSubject, Body = _blacklistBody };
            var pushCommand = new SendPushbulletAlertCommand { ItemId = message.ListItemId, PlateId = message.PlateId, Subject = _blacklistSubject, Body = _blacklistBody };
            _commandQueue.Push(emailCommand);
            _commandQueue.Push(pushCommand);
        }

        public void Handle(SpeedEvent message)
        {
            var emailCommand = new SendEmailAlertCommand { PlateId = message.PlateId, Subject = _speedSubject, Body = _speedBody };
            var pushCommand = new SendPushbulletAlertCommand { PlateId = message.PlateId, Subject = _speedSubject, Body = _speedBody };
            _commandQueue.Push(emailCommand);
            _commandQueue.Push(pushCommand);
        }

        public void Handle(ProwlingEvent message)
        {
            // Only prowling carries a count, so the number of sightings reaches $hitcount$.
            var emailCommand = new SendEmailAlertCommand { PlateId = message.PlateId, Count = message.Times, Subject = _prowlingSubject, Body = _prowlingBody };
            var pushCommand = new SendPushbulletAlertCommand { PlateId = message.PlateId, Count = message.Times, Subject = _prowlingSubject, Body = _prowlingBody };
            _commandQueue.Push(emailCommand);
            _commandQueue.Push(pushCommand);
        }

        public void Handle(KamikazeEvent message)
        {
            var emailCommand = new SendEmailAlertCommand { PlateId = message.PlateId, Subject = _kamikazeSubject, Body = _kamikazeBody };
            var pushCommand = new SendPushbulletAlertCommand { PlateId = message.PlateId, Subject = _kamikazeSubject, Body = _kamikazeBody };
            _commandQueue.Push(emailCommand);
            _commandQueue.Push(pushCommand);
        }

        public void Handle(TimeInZoneEvent message)
        {
            var emailCommand = new SendEmailAlertCommand { PlateId = message.PlateId, Subject = _timeInZoneSubject, Body = _timeInZoneBody };
            var pushCommand = new SendPushbulletAlertCommand { PlateId = message.PlateId, Subject = _timeInZoneSubject, Body = _timeInZoneBody };
            _commandQueue.Push(emailCommand);
            _commandQueue.Push(pushCommand);
        }

        public void Execute(SendPushbulletAlertCommand message, CancellationToken cancellationToken)
        {
            // Pushbullet is gated only by the licensed feature; the email toggle does not apply to
            // it.
            if (!_licenseChecker.CheckFeature(Common.Licensing.Feature.PushbulletAlerts))
                return;

            var plate = _plateService.GetAsync(message.PlateId).ConfigureAwait(false).GetAwaiter().GetResult();
            IEnumerable<User> users = null;
            ListItem listItem = null;
            if (message.ItemId > 0)
            {
                listItem = _listItemService.GetAsync(message.ItemId).ConfigureAwait(false).GetAwaiter().GetResult();
                var list = _plateListService.Get(listItem.ListId);
                // Recipients here are users with a Pushbullet API key.
                users = _userService.GetAsync(list.UserIds).ConfigureAwait(false).GetAwaiter().GetResult().Where(s => s.PushbulletApikey.IsNotNullOrWhiteSpace());
            }
            else
            {
                var zone = _zoneService.Get(plate.ZoneId);
                users = _userService.GetAsync(zone.UserIds).ConfigureAwait(false).GetAwaiter().GetResult().Where(s => s.PushbulletApikey.IsNotNullOrWhiteSpace());
            }

            // Returns before any per-language work when no user has a key.
            if (!users.Any())
                return;

            var languages = users.Select(s => s.Language).Distinct().ToList();

            // Only the OCR image is sent, as a file path. An empty string means no image, either
            // because it is not referenced or because the file is missing. Environment images are
            // not sent.
            var path = plate.OcrImageId > 0 && _diskProvider.FileExists(plate.OcrImage.Value.Path) ? plate.OcrImage.Value.Path : "";
            foreach (var language in languages)
            {
                var title = PrepareContent(message.Subject, plate, listItem, message.Count, language);
                var body = PrepareContent(message.Body, plate, listItem, message.Count, language);
                var toSendUsers = users.Where(s => s.Language.Equals(language, StringComparison.InvariantCultureIgnoreCase));
                try
                {
                    // Sends to every user in this language group concurrently and waits for all of
                    // them. A user with no selected devices passes a null device list. Failures
                    // are caught per language, so later groups still send.
                    Task.WhenAll(toSendUsers.Select(u => _pushbulletService.SendNotification(u.PushbulletApikey, u.PushbulletSelectedDevices?.Select(s => s.iden).ToList(), title, body, path).LogExceptions())).GetAwaiter().GetResult();
                }
                catch (Exception e)
                {
                    _logger.Error(e, "At least one pushbullet message failed.");
                }
            }
        }
    }
}
