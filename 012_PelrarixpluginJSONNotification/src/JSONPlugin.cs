/*
 * Turns each plate read into a JSON POST for every notification target stored against the reader
 * that produced it. At plugin start the table mapping is registered and a template file is read
 * into _jsonMessage. HandleAsync later fills that template's $name$ tokens with plate, image and
 * camera data through PrepareMessage and posts the result. Targets are looked up through
 * IJSONService and posted in turn, each response awaited before the next request.
 */
using NLog;
using System;
using System.Collections.Generic;
using System.Device.Location;
using System.Threading.Tasks;
using Pelrarix.Common.Disk;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Http;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using BeldeNix;

namespace Pelrarix.plugin.JSONNotification
{
    /// <summary>
    ///   Sends plate reads as JSON notifications
    /// </summary>
    public class JSONPlugin : IHandleAsync<PlateReadedEvent>, IHandle<PluginStartEvent>
    {
        /// <summary>
        /// Template set by the start handler and read by HandleAsync; it stays empty until start
        /// runs, or if the file could not be read, and then every posted body is empty.
        /// </summary>
        private string _jsonMessage = "";
        private readonly IJSONService _jsonService;
        private readonly Logger _logger;
        private readonly IAppFolderInfo _folderInfo;
        private readonly IDiskProvider _diskProvider;
        private readonly IHttpClient _httpClient;

        public JSONPlugin(IAppFolderInfo folderInfo, IDiskProvider diskProvider, IJSONService jsonService,
            IHttpClient httpClient, Logger logger)
        {
            _logger = logger;
            _jsonService = jsonService;
            _folderInfo = folderInfo;
            _diskProvider = diskProvider;
            _httpClient = httpClient;
        }

        /// <summary>
        /// Registers the model's table mapping, then loads event.json from the startup folder as
        /// the message template.
        /// </summary>
        public void Handle(PluginStartEvent message)
        {
            TableMapping.Map();
            _jsonMessage = LoadFile("event.json");
        }

        /// <summary>
        /// Returns the file's full text, or logs the exception and returns an empty string when the
        /// read fails, so a failed read does not stop the plugin from starting.
        /// </summary>
        private string LoadFile(string filename)
        {
            string file = System.IO.Path.Combine(_folderInfo.StartUpFolder, filename);
            try
            {
                return _diskProvider.ReadAllText(file);
            }
            catch (Exception ex)
            {
                _logger.Error(ex, "Error initializing JSON object");
            }
            return "";
        }

        /// <summary>
        /// Fills the template by plain string replacement, one token at a time; tokens missing from
        /// the template are skipped and all other text is left unchanged.
        /// </summary>
        private string PrepareMessage(JSONModel model, PlateReadedEvent message, GeoPosition<GeoCoordinate> position,
            string xml)
        {
            // TimeStamp is taken as milliseconds and turned into ticks counted from 0001-01-01, so
            // 1000 becomes 10,000,000 ticks, 00:00:01 on that day; zzz appends the local offset.
            var timestamp = new DateTime(message.Plate.TimeStamp*TimeSpan.TicksPerMillisecond, DateTimeKind.Local)
                .ToString("yyyy-MM-ddTHH:mm:sszzz");

            string result = xml.Replace("$timestamp$", timestamp);
            result = result.Replace("$platenumber$", message.Plate.PlateNumber);
            result = result.Replace("$cameraid$", model.CameraId);
            result = result.Replace("$country$", message.Plate.PlateCountry);
            result = result.Replace("$confidence$", string.Format("{0:N2}", message.Plate.GlobalConfidence));
            result = result.Replace("$charheight$", string.Format("{0:N2}", message.Plate.AvgDigitsHeight));
            result = result.Replace("$processingtime$",
                string.Format("{0:N0}", message.Plate.ProcessingTimeOCR));
            // PlatePosition holds left, top, right and bottom at indexes 0 to 3, written here as
            // raw pixels.
            result = result.Replace("$top$", string.Format("{0}", message.Plate.PlatePosition[1]));
            result = result.Replace("$left$", string.Format("{0}", message.Plate.PlatePosition[0]));
            result = result.Replace("$bottom$", string.Format("{0}", message.Plate.PlatePosition[3]));
            result = result.Replace("$right$", string.Format("{0}", message.Plate.PlatePosition[2]));
            // Relative edges divide by the OCR image size: top 120 in a 480-pixel-high image gives
            // 0.25, formatted with two decimals in the current culture.
            result = result.Replace("$absolutetop$",
                string.Format("{0:N2}",
                    (Double) message.Plate.PlatePosition[1]/message.Plate.ImageOcr.Height));
            result = result.Replace("$absoluteteleft$",
                string.Format("{0:N2}",
                    (Double) message.Plate.PlatePosition[0]/message.Plate.ImageOcr.Width));
            result = result.Replace("$absolutebottom$",
                string.Format("{0:N2}",
                    (Double) message.Plate.PlatePosition[3]/message.Plate.ImageOcr.Height));
            result = result.Replace("$absoluteright$",
                string.Format("{0:N2}",
                    (Double) message.Plate.PlatePosition[2]/message.Plate.ImageOcr.Width));
            result = result.Replace("$width$", message.Plate.ImageOcr.Width.ToString());
            result = result.Replace("$height$", message.Plate.ImageOcr.Height.ToString());
            result = result.Replace("$make$", message.Plate.VehicleMake.ToString());
            result = result.Replace("$model$", message.Plate.VehicleModel.ToString());
            result = result.Replace("$vehiclecolor$", message.Plate.VehicleColor.ToString());
            result = result.Replace("$region$", message.Plate.PlateRegion);
            result = result.Replace("$direction$", message.Plate.VehicleDirection.ToString());
            result = result.Replace("$category$", message.Plate.PlateCategory);
            // HandleAsync passes null for the position, so on that path the latitude and longitude
            // tokens become empty strings.
            if (position != null)
            {
                result = result.Replace("$latitude$",
                    position.Location.Latitude.ToString());
                result = result.Replace("$longitude$",
                    position.Location.Longitude.ToString());
            }
            else
            {
                result = result.Replace("$latitude$", "");
                result = result.Replace("$longitude$", "");
            }
            // The image is encoded as JPEG; $sizeinbytes$ is that JPEG's length, not the length of
            // the Base64 text, which is about four thirds larger.
            var buffer = message.Plate.ImageOcr.GetImageBytesAs(VxImage.ImageType.VX_JPEG);
            result = result.Replace("$sizeinbytes$", buffer.Length.ToString());
            var imagebase64 = Convert.ToBase64String(buffer);
            result = result.Replace("$image$", imagebase64);


            return result;
        }

        /// <summary>
        /// Posts one request per target found for the reader; with no targets nothing is sent.
        /// </summary>
        public async Task HandleAsync(PlateReadedEvent message)
        {
            List<JSONModel> list = await _jsonService.FindByPlateReaderId(message.PlateReaderId).ConfigureAwait(false);

            foreach (JSONModel item in list)
            {
                var request = new HttpRequest(item.URL)
                {
                    Method = HttpMethod.POST,
                    RequestTimeout = new TimeSpan(0, 0, 0, 20)
                };
                request.Headers.ContentType = "application/json";
                // Credentials are added only when both the username and the password hold
                // non-blank text.
                if (item.Username.IsNotNullOrWhiteSpace() && item.Password.IsNotNullOrWhiteSpace())
                {
                    request.AddBasicAuthentication(item.Username, item.Password);
                }
                string result = PrepareMessage(item, message, null, _jsonMessage);
                request.SetContent(result);
                var response = await _httpClient.Post(request).ConfigureAwait(false);
                // An HTTP error response is logged and the loop moves on to the next target.
                if (response.HasHttpError)
                {
                    _logger.Error("Error sending notification {0}", response);
                }
                else
                {
                    _logger.Debug("Notification sent correctly");
                }
            }
        }
    }
}
