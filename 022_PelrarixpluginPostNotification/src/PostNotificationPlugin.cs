/*
 * Sends an HTTP POST with an XML body to a per-reader endpoint whenever a plate is read,
 * authorized or blacklisted. On the plugin start event it registers the table mapping and loads
 * three XML templates from the startup folder. Each async handler then looks up the reader's
 * settings, fills the matching template's $name$ placeholders with plate, image and GPS data, and
 * writes the request over a raw TCP socket. A handler does nothing while its template is null, so
 * events before start, or after a template failed to load, produce no request. Responses are only
 * logged.
 */
using System;
using System.Device.Location;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Xml;
using NLog;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.TPL;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using BeldeNix;

namespace Pelrarix.plugin.PostNotification {
    public class PostNotificationPlugin :
        IHandle<PluginStartEvent>,
        IHandleAsync<PlateReadedEvent>,
        IHandleAsync<PlateAuthorizedEvent>,
        IHandleAsync<PlateBlacklistEvent>{
        private readonly IPostNotificationService _postService;
        private readonly IAppFolderInfo _folderInfo;
        private readonly Logger _logger;
        /// <summary>
        /// The three templates stay null until Handle(PluginStartEvent) loads them, and stay null
        /// if their file fails to load.
        /// </summary>
        private string _xmlPlateReaded;
        private string _xmlPlateBlacklist;
        private string _xmlPlatewhitelist;
        private readonly IGPSProvider _gpsProvider;


        public PostNotificationPlugin(IPostNotificationService postService, IGPSProvider gpsProvider, IAppFolderInfo folderInfo, Logger logger) {
            _postService = postService;
            _folderInfo = folderInfo;
            _gpsProvider = gpsProvider;
            _logger = logger;
        }

        /// <summary>
        /// Returns the first socket that connects, trying each resolved address in order, or null
        /// if none connects.
        /// </summary>
        private static Socket ConnectSocket(string server, int port, Logger log) {
            Socket s = null;
            IPHostEntry hostEntry = null;

            IPAddress ip;
            // A literal IP address is used directly, so no DNS lookup happens; an address family
            // mismatch is still handled by the loop below.
            if (IPAddress.TryParse(server, out ip)) {
                hostEntry = new IPHostEntry();
                hostEntry.AddressList = new[] { ip };
            }
            else {
                // Get host related information.
                hostEntry = Dns.GetHostEntry(server);
            }

            // Loop through the AddressList to obtain the supported AddressFamily. This is to avoid
            // an exception that occurs when the host IP Address is not compatible with the address family
            // (typical in the IPv6 case).
            foreach (IPAddress address in hostEntry.AddressList) {
                var ipe = new IPEndPoint(address, port);
                var tempSocket =
                    new Socket(ipe.AddressFamily, SocketType.Stream, ProtocolType.Tcp);

                // A refused or unreachable address is ignored so that the next address in the list
                // is tried.
                try {
                    tempSocket.Connect(ipe);

                    if (tempSocket.Connected) {
                        s = tempSocket;
                        break;
                    }
                }
                catch (Exception) {
                }
            }
            // Null here means every address failed; SendMessage checks for it and logs the host
            // and port.
            return s;
        }

        /// <summary>
        /// Fills a template by plain string replacement, so a placeholder that appears twice is
        /// replaced everywhere. A null replacement value removes the placeholder. For example, with
        /// no OCR image, the width, height, absolute ratios and $sizeinbytes$ all become empty, and
        /// $base64jpeg$ becomes the empty Base64 string.
        /// </summary>
        private string PrepareMessage(PostNotificationModel model,PlateReadedEvent message, GeoPosition<GeoCoordinate> position,String xml) 
        {
            // TimeStamp is multiplied by 10000 to get DateTime ticks of 100 ns, so it is read as
            // milliseconds from year 1; a value of 1500 gives 15,000,000 ticks, which is 1.5
            // seconds after midnight of 0001-01-01.
            string xmlString = xml.Replace("$timestamp$", new DateTime(message.Plate.TimeStamp  * 10000, DateTimeKind.Local).ToString("yyyy-MM-ddTHH:mm:sszzz"));
            xmlString = xmlString.Replace("$platenumber$", message.Plate.PlateNumber);
            xmlString = xmlString.Replace("$cameraid$", model.CameraId);
            xmlString = xmlString.Replace("$country$", message.Plate.PlateCountry.ToString());
            // N2 and N0 use the current culture, so the decimal and group separators depend on the
            // machine's settings.
            xmlString = xmlString.Replace("$confidence$", string.Format("{0:N2}", message.Plate.GlobalConfidence));
            xmlString = xmlString.Replace("$charheight$", string.Format("{0:N2}", message.Plate.AvgDigitsHeight));
            xmlString = xmlString.Replace("$processingtime$", string.Format("{0:N0}", message.Plate.ProcessingTimeOCR));
            // PlatePosition is indexed as left, top, right, bottom at positions 0 to 3; it must
            // hold at least four entries or this throws.
            xmlString = xmlString.Replace("$top$", string.Format("{0}", message.Plate.PlatePosition[1]));
            xmlString = xmlString.Replace("$left$",  string.Format("{0}", message.Plate.PlatePosition[0]));
            xmlString = xmlString.Replace("$bottom$",  string.Format("{0}", message.Plate.PlatePosition[3]));
            xmlString = xmlString.Replace("$right$",  string.Format("{0}", message.Plate.PlatePosition[2]));
            // Pixel coordinates are divided by image size to give a fraction; for example, top 120
            // in a 480-pixel-high image gives 0.25. A null image makes the quotient null, and the
            // placeholder becomes empty.
            xmlString = xmlString.Replace("$absolutetop$", String.Format("{0:N2}", (double)message.Plate.PlatePosition[1] / message.Plate.ImageOcr?.Height));
            xmlString = xmlString.Replace("$absoluteteleft$", String.Format("{0:N2}", (double)message.Plate.PlatePosition[0] / message.Plate.ImageOcr?.Width));
            xmlString = xmlString.Replace("$absolutebottom$", String.Format("{0:N2}", (double)message.Plate.PlatePosition[3] / message.Plate.ImageOcr?.Height));
            xmlString = xmlString.Replace("$absoluteright$", String.Format("{0:N2}", (double)message.Plate.PlatePosition[2] / message.Plate.ImageOcr?.Width));
            xmlString = xmlString.Replace("$width$", message.Plate.ImageOcr?.Width.ToString());
            xmlString = xmlString.Replace("$height$",message.Plate.ImageOcr?.Height.ToString());
            xmlString = xmlString.Replace("$make$",message.Plate.VehicleMake.ToString());
            xmlString = xmlString.Replace("$model$",message.Plate.VehicleModel.ToString());
            xmlString = xmlString.Replace("$vehiclecolor$", message.Plate.VehicleColor.ToString());
            xmlString = xmlString.Replace("$region$",message.Plate.PlateRegion);
            xmlString = xmlString.Replace("$direction$",message.Plate.VehicleDirection.ToString());
            xmlString = xmlString.Replace("$category$",message.Plate.PlateCategory);
            // Without a GPS fix, both coordinates are left empty rather than the placeholders
            // staying in the XML.
            if (position != null) {
                xmlString = xmlString.Replace("$latitude$",position.Location.Latitude.ToString());
                xmlString = xmlString.Replace("$longitude$",position.Location.Longitude.ToString());
            }
            else {
                xmlString = xmlString.Replace("$latitude$","");
                xmlString = xmlString.Replace("$longitude$","");
            }
            // The image is re-encoded as JPEG for each message; its byte length, not the Base64
            // length, fills $sizeinbytes$.
            var imageBytes = message.Plate.ImageOcr?.GetImageBytesAs(VxImage.ImageType.VX_JPEG);
            xmlString = xmlString.Replace("$sizeinbytes$", imageBytes?.Length.ToString());
            var base64Image = Convert.ToBase64String(imageBytes ?? new byte[0]);
            xmlString = xmlString.Replace("$base64jpeg$",base64Image);

            return xmlString;
        }
        /// <summary>
        /// Fills the blacklist template. Unlike the read-event overload, $top$, $left$, $bottom$
        /// and $right$ hold fractions of the image size rather than pixels. There is no
        /// $processingtime$, $category$ or $absolute…$ placeholder, so such text in this template
        /// stays unchanged.
        /// </summary>
        private string PrepareMessage(PostNotificationModel model, PlateBlacklistEvent message, GeoPosition<GeoCoordinate> position, String xml)
        {
            string xmlString = xml.Replace("$timestamp$", new DateTime(message.Plate.TimeStamp * 10000, DateTimeKind.Local).ToString("yyyy-MM-ddTHH:mm:sszzz"));
            xmlString = xmlString.Replace("$platenumber$", message.Plate.PlateNumber);
            xmlString = xmlString.Replace("$cameraid$", model.CameraId);
            xmlString = xmlString.Replace("$confidence$", string.Format("{0:N2}", message.Plate.GlobalConfidence));
            xmlString = xmlString.Replace("$charheight$", string.Format("{0:N2}", message.Plate.AvgDigitsHeight));
            // For example, a left edge of 320 in a 640-pixel-wide image writes 0.50 into $left$.
            xmlString = xmlString.Replace("$top$", string.Format("{0:N2}", (double)message.Plate.PlatePosition[1] / message.Plate.ImageOcr?.Height));
            xmlString = xmlString.Replace("$left$", string.Format("{0:N2}", (double)message.Plate.PlatePosition[0] / message.Plate.ImageOcr?.Width));
            xmlString = xmlString.Replace("$bottom$", string.Format("{0:N2}", (double)message.Plate.PlatePosition[3] / message.Plate.ImageOcr?.Height));
            xmlString = xmlString.Replace("$right$", string.Format("{0:N2}", (double)message.Plate.PlatePosition[2] / message.Plate.ImageOcr?.Width));
            xmlString = xmlString.Replace("$width$", message.Plate.ImageOcr?.Width.ToString());
            xmlString = xmlString.Replace("$height$", message.Plate.ImageOcr?.Height.ToString());
            xmlString = xmlString.Replace("$country$", message.Plate.PlateCountry.ToString());
            xmlString = xmlString.Replace("$make$", message.Plate.VehicleMake.ToString());
            xmlString = xmlString.Replace("$model$", message.Plate.VehicleModel.ToString());
            xmlString = xmlString.Replace("$vehiclecolor$", message.Plate.VehicleColor.ToString());
            xmlString = xmlString.Replace("$region$", message.Plate.PlateRegion);
            xmlString = xmlString.Replace("$direction$", message.Plate.VehicleDirection.ToString());
            if (position != null)
            {
                xmlString = xmlString.Replace("$latitude$", position.Location.Latitude.ToString());
                xmlString = xmlString.Replace("$longitude$", position.Location.Longitude.ToString());
            }
            else
            {
                xmlString = xmlString.Replace("$latitude$", "");
                xmlString = xmlString.Replace("$longitude$", "");
            }
            var imageBytes = message.Plate.ImageOcr?.GetImageBytesAs(VxImage.ImageType.VX_JPEG);
            xmlString = xmlString.Replace("$sizeinbytes$", imageBytes?.Length.ToString());
            var base64Image = Convert.ToBase64String(imageBytes ?? new byte[0]);
            xmlString = xmlString.Replace("$base64jpeg$", base64Image);
            return xmlString;
        }

        /// <summary>
        /// Writes a hand-built HTTP/1.1 request and reads a single reply chunk. Every failure (no
        /// connection, or a send or receive error) is logged and ends the method without throwing.
        /// A non-200 status is logged as an error.
        /// </summary>
        private void SendMessage(PostNotificationModel notificationInfo, string xml) {
            // Only the first Receive fills this 1024-byte buffer, so anything the server sends
            // past that is never read or checked.
            byte[] data = new byte[1024];
            int len;
            // A null socket is allowed in using; the null check below logs and returns before any
            // use.
            using (Socket conn = ConnectSocket(notificationInfo.Host, notificationInfo.Port, _logger)) {
                if (conn == null) {
                    _logger.Error("Unable to connect to host {0}:{1}", notificationInfo.Host, notificationInfo.Port);
                    return;
                }
                conn.SendTimeout = 10000;
                conn.ReceiveTimeout = 10000;

                // Content-Length counts UTF-8 bytes, not characters, so non-ASCII text in the XML
                // still gives a correct length.
                string req = 
                    $"POST {notificationInfo.Path} HTTP/1.1\r\nContent-Type: text/xml\r\nContent-Length: {Encoding.UTF8.GetByteCount(xml)}\r\nHost: {notificationInfo.Host}\r\nConnection: Keep-Alive\r\n\r\n{xml}";
                _logger.Trace("Sending: {0}", req);

                try {
                    len = conn.Send(Encoding.UTF8.GetBytes(req));
                }
                catch (SocketException e) {
                    var response = $"SocketException sending ({e.SocketErrorCode}): {e.Message}";
                    if (e.InnerException != null) {
                        response += Environment.NewLine + "InnerException: " + e.InnerException.Message;
                    }

                    _logger.Error(response, e);
                    return;
                }

                _logger.Trace("Sent {0} bytes of {1} bytes", len, req.Length);
                try {
                    // Waits up to the 10-second receive timeout for the first reply bytes; a
                    // timeout raises a SocketException and is logged below.
                    len = conn.Receive(data);
                }
                catch (SocketException e) {
                    var response = $"SocketException receiving ({e.SocketErrorCode}): {e.Message}";
                    if (e.InnerException != null) {
                        response += Environment.NewLine + "InnerException: " + e.InnerException.Message;
                    }

                    _logger.Error(response, e);
                    return;
                }
            }
            // Parsing happens after the socket is disposed; it uses only the bytes already copied
            // into data.
            string headerDelimiter = "\r\n\r\n";
            string response1 = Encoding.UTF8.GetString(data, 0, len);
            _logger.Trace("Server response: " + response1);

            // The status line must be the very first line; the reason-phrase group accepts only
            // word characters and whitespace, so other phrases fail the match.
            var match = Regex.Match(response1, @"^HTTP/(?<version>[\d\.]+) (?<code>\d+) (?<message>[\w\s]+)\r\n");
            var contentLengthMatch = Regex.Match(response1, @"^Content-Length: (?<length>\d+)\r\n", RegexOptions.Multiline);
            var endHeader = response1.IndexOf(headerDelimiter);

            // Any missing part (no bytes, no status line, no Content-Length header or no blank
            // line ending the headers) only logs a warning; nothing is retried.
            if (len == 0 || !match.Success || !contentLengthMatch.Success || endHeader == -1) {
                _logger.Warn("Unknown response ({0}): {1}", len, response1);
            }

            // The status code is checked only when the status line was parsed; a failed match
            // skips this error log.
            if (match.Success && Int32.Parse(match.Groups["code"].Value) != 200) {
                _logger.Error("Error in response {0}", response1);
            }
        }

        /// <summary>
        /// Looks up the reader's settings on the calling thread, then builds and sends the message
        /// on a pool thread. No settings row or no loaded template means no request. Exceptions
        /// from the work task go through LogExceptions rather than directly to the awaiting caller.
        /// </summary>
        public async Task HandleAsync(PlateReadedEvent message) {
            var notificationInfo = _postService.FindByPlateReaderId(message.PlateReaderId);
            if (notificationInfo != null && _xmlPlateReaded != null) {
                // The GPS read, JPEG encoding and blocking socket I/O run inside Task.Run, off the
                // event dispatch thread.
                await Task.Run(() => {
                    if (notificationInfo != null && _xmlPlateReaded != null) {
                        var position = _gpsProvider.Position;

                        var messageSend = PrepareMessage(notificationInfo, message, position, _xmlPlateReaded);

                        SendMessage(notificationInfo, messageSend);
                    }
                }).LogExceptions().ConfigureAwait(false);
            }
        }
        /// <summary>
        /// Loads an XML file from the startup folder and re-serializes it with one-space indents,
        /// CRLF line breaks and no XML declaration. The resulting text becomes a template.
        /// Placeholder text in elements and attributes passes through unchanged. Malformed or
        /// missing files are logged as warnings and return null.
        /// </summary>
        private string LoadFile(string filename)
        {
            string messageObject = null;
            string file = Path.Combine(_folderInfo.StartUpFolder, filename);
            try
            {
                var xmlDoc = new XmlDocument();
                xmlDoc.Load(file);
                var output = new StringBuilder();
                var settings = new XmlWriterSettings();
                settings.Indent = true;
                settings.IndentChars = " ";
                settings.NewLineChars = "\r\n";
                settings.NewLineHandling = NewLineHandling.Replace;
                settings.OmitXmlDeclaration = true;
                using (XmlWriter writer = XmlWriter.Create(output, settings))
                {
                    xmlDoc.Save(writer);
                }
                messageObject = output.ToString();
            }
            catch (Exception e)
            {
                _logger.Warn(e, "Error loading " + filename);
            }

            return messageObject;
        }
        /// <summary>
        /// Must run before the async handlers can send anything, because it registers the database
        /// mapping and loads all three templates. Each start reloads the files, replacing any
        /// earlier templates.
        /// </summary>
        public void Handle(PluginStartEvent message)
        {
            _logger.Info("Starting plugin PostNotification");
            TableMapping.Map();
            _xmlPlateReaded = LoadFile("event.xml");
            _xmlPlateBlacklist = LoadFile("blacklist.xml");
            _xmlPlatewhitelist = LoadFile("authorized.xml");
        }
        /// <summary>
        /// Same flow as the read handler, but uses the template loaded from authorized.xml.
        /// </summary>
        public async Task HandleAsync(PlateAuthorizedEvent message) {
            var notificationInfo = _postService.FindByPlateReaderId(message.PlateReaderId);
            if (notificationInfo != null && _xmlPlatewhitelist != null) {
                await Task.Run(() => {
                    if (notificationInfo != null && _xmlPlatewhitelist != null) {
                        var position = _gpsProvider.Position;

                        var messageSend = PrepareMessage(notificationInfo, message,position, _xmlPlatewhitelist);
                        SendMessage(notificationInfo, messageSend);
                    }
                }).LogExceptions().ConfigureAwait(false);
            }
        }

        /// <summary>
        /// Same flow, but uses the template loaded from blacklist.xml and the blacklist
        /// PrepareMessage overload.
        /// </summary>
        public async Task HandleAsync(PlateBlacklistEvent message) {
            var notificationInfo = _postService.FindByPlateReaderId(message.PlateReaderId);
            if (notificationInfo != null && _xmlPlateBlacklist != null) {
                await Task.Run(() => {
                    if (notificationInfo != null && _xmlPlateBlacklist != null) {
                        var position = _gpsProvider.Position;

                        var messageSend = PrepareMessage(notificationInfo, message, position, _xmlPlateBlacklist);
                        SendMessage(notificationInfo, messageSend);
                    }
                }).LogExceptions().ConfigureAwait(false);
            }
        }
    }
}
