/*
 * Sends a plate's image to a make/model recognition service and returns the answer as an
 * MMCResult. The constructor reads the server string and code once and picks a mode: none, an HTTP
 * service (server string contains "http") or a TCP host:port server. DoProcess then sends each
 * plate to the path for that mode. The HTTP path posts a crop around the plate, makes a second
 * request for colors and merges them into the labels by index, and turns any failure into an
 * exception. The TCP path sends a binary-serialized MMCPetition whose Frontal/Read type comes from
 * a fixed type, an ROI map or the vehicle direction, reads back a "make_model" string, and on
 * failure logs and returns null.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Pelrarix.Common.Cache;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Http;
using Pelrarix.Common.Instrumentation;
using Pelrarix.Common.Serializer;
using MMCServer.MMC;
using SyriRen;
using BeldeNix;
using NLog;
using System.Net.Sockets;
using HttpClient = Pelrarix.Common.Http.HttpClient;
using Logger = NLog.Logger;
using System.Collections.Generic;

namespace MMC
{
    public class MMCConnector
    {
        /// <summary>
        /// Let's hide the Mmc processer
        /// </summary>
        private enum Processer
        {
            /// <summary>
            /// Chosen once in the constructor: NONE makes DoProcess return null without any
            /// request, ORPIX selects the HTTP path and PELRARIX the TCP socket path.
            /// </summary>
            NONE,
            ORPIX,
            PELRARIX,
        };

        /// <summary>
        /// Only lets the server answer be read as a plain string.
        /// </summary>
        private sealed class StringOnlyBinder : SerializationBinder
        {
            /// <summary>
            /// Used only while reading the reply in DoProcessPelrarix: a stream naming any type
            /// other than System.String fails with SerializationException, which that method logs
            /// before returning null.
            /// </summary>
            public override Type BindToType(string assemblyName, string typeName)
            {
                if (typeName == typeof(string).FullName)
                {
                    return typeof(string);
                }
                throw new SerializationException("Unexpected type in MMC answer: " + typeName);
            }
        }

        /// <summary>
        /// Base URL for the HTTP path, or only the host part before ':' for the TCP path.
        /// </summary>
        private readonly string _ServerUrl;
        private readonly int    _ServerPort;
        /// <summary>
        /// Starts as mmc_code. The HTTP path replaces it with every other character, while the TCP
        /// path keeps it and reads it as an image-type setting.
        /// </summary>
        private readonly string _TokenId;

        private readonly IHttpClient _httpClient;
        private readonly Logger _logger;
        private readonly Processer _processer;

        /// <summary>
        /// Stays null unless the token is non-blank and not an integer; ExtractImageType relies on
        /// its catch to treat a null map like a missing ROI.
        /// </summary>
        private Dictionary<int, ImageType> _roiToImageType;
        /// <summary>
        /// -1 means no fixed type; ExtractImageType uses only 0 and 1 directly, and any other value
        /// falls through to the map and direction.
        /// </summary>
        private int _defaultImageType = -1;

        public MMCConnector(string mmc_code, string serverUrl)
        {
            _TokenId   = mmc_code;
            _ServerUrl = serverUrl;
            _logger    = PelrarixLogger.GetLogger(this);
            _httpClient = new HttpClient(PelrarixLogger.GetLogger(typeof(HttpClient)), new CacheManager());

            if (serverUrl.IsNullOrWhiteSpace())
            {
                _processer = Processer.NONE;
                return;
            }

            // Any server string containing "http" anywhere selects the HTTP path before host:port
            // parsing is tried.
            if (serverUrl.Contains("http"))
            {// inicitar Procesador Orpix

                // Keeps the characters at even indexes of the first 2*(Length/2) characters:
                // "a1b2" gives "ab", and for an odd length such as "a1b2c" the last character is
                // dropped, also giving "ab".
                int len = mmc_code.Length / 2; var index = 0;
                if (mmc_code.Length == 0)
                {
                    _processer = Processer.NONE;
                    return;
                }
                char[] myChar = new char[len];
                for (int i = 0; i < 2 * len - 1; i += 2)
                {
                    myChar[index] = mmc_code[i];
                    index++;
                }
                _TokenId   = new string(myChar);
                _processer = Processer.ORPIX;
                return;
            }

            //Procesador Pelrarix
            string[] split = serverUrl.Split(new char[] { ':' });
            // More than one ':', as in "a:b:c", disables processing.
            if (split.Length > 2)
            {
                _processer = Processer.NONE;
                return;
            }
            
            _ServerUrl = split[0];

            // A bare host or a non-numeric port falls back to 23333: "host" and "host:x" both use
            // port 23333, while "host:4000" uses 4000.
            if (split.Length == 1 || !int.TryParse(split[1], out _ServerPort))
            {
                _ServerPort = 23333;
            }

            // check the mmc_code has some valid configuration
            // if mmc_code is not a number , could indicate exceptional behaviours for triggering the mmc process (for example set because some direction criteria)
            // _defaultImageType >= zero -> set a "valid" image type for processing
            // _defaultImageType <  zero -> set an "valid" exceptional image type for processing
            // Else roiToImageType dict used
            if (_TokenId.IsNotNullOrWhiteSpace() && !int.TryParse(_TokenId, out _defaultImageType))
            {
                // A failed TryParse writes 0 to the out value, which ExtractImageType would take
                // as Frontal, so -1 is restored.
                _defaultImageType = -1;
                _roiToImageType = new Dictionary<int, ImageType>();
                // Entries are space-separated "roi:type" pairs, e.g. "3:0 7:1" maps ROI 3 to
                // Frontal and ROI 7 to Read; entries without exactly one ':' are skipped.
                foreach (var roi_type in _TokenId.TrimStart(' ').TrimEnd(' ').Split(' '))
                {
                    var roiAndType = roi_type.Split(':');
                    if (roiAndType.Length == 2)
                    {
                        try
                        {
                            var roiId     = int.Parse(roiAndType[0]);
                            var imageType = int.Parse(roiAndType[1]);
                            if (imageType < 0 || imageType > 1)
                            {
                                continue;
                            }
                            
                            // A non-numeric part or a repeated ROI id throws here and is
                            // swallowed, so the first mapping for an ROI wins.
                            _roiToImageType.Add(roiId, (ImageType)imageType);
                        }catch(Exception){}
                    }
                }
            }
            _processer = Processer.PELRARIX;
        }

        private ImageType GetImageTypeByDirection(TypeVehicleDirection direction)
        {
            // Reached only when neither a fixed type nor an ROI entry applies.
            if (direction == TypeVehicleDirection.R2L_OUTBOUND ||
                direction == TypeVehicleDirection.L2R_OUTBOUND)
            {
                return ImageType.Frontal;
            }
            return ImageType.Read;
        }

        /// <summary>
        /// If a _default_image is configured always returns it, else tries to obtaind a _type_image 
        /// associated to the roiId in this._roiToImageType. Finally, if not finds it , uses the direction information for setting it.
        /// </summary>
        /// <param name="plate"></param>
        /// <returns></returns>
        private ImageType ExtractImageType(AlprPlate plate)
        { 
            if (_defaultImageType >= 0 && _defaultImageType < 2)
            {
                return (ImageType)_defaultImageType;
            }
            try
            {
                // Throws KeyNotFoundException for an unmapped ROI and NullReferenceException when
                // no map was built; both are caught so the direction decides.
                return _roiToImageType[plate.RoiId];
            }
            catch (Exception)
            {}

            return GetImageTypeByDirection(plate.VehicleDirection);
        }

        /// <summary>
        /// Warning! jserver_MMC_0_2 has no Soft Thread-safe implementation for client request!!!!!
        /// Anyway it's very fast and can attend a lot of requests one by one , don't creatte an async call here!!
        /// </summary>
        /// <param name="plate"></param>
        /// <returns></returns>
        private MMCResult DoProcessPelrarix(AlprPlate plate)
        {
            // Returns null without connecting when there is no OCR image to send.
            if (plate == null || plate.ImageOcr == null) return null;
            try
            {
                var sendObject = new MMCPetition(plate.ImageOcr.GetImageBytes, plate.PlatePosition, ExtractImageType(plate), (int)plate.AvgDigitsHeight);
                using (var vaxClient = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp))
                {
                    // A new connection is opened for every plate, and the using block closes it
                    // once the reply is read or an exception occurs.
                    vaxClient.Connect(_ServerUrl,_ServerPort);
                    // ownsSocket is false, so disposing the stream leaves closing the socket to
                    // the outer using.
                    using (var streamClient = new NetworkStream(vaxClient, false))
                    {
                        var formatter = new BinaryFormatter { Binder = new StringOnlyBinder() };
                        //until we take the MMC answer we serialize the object in vaxServer
                        formatter.Serialize(streamClient, sendObject);
                        //stuck forever until gets the answer from Server
                        string resp = formatter.Deserialize(streamClient) as string;
                        if (resp.IsNotNullOrWhiteSpace())
                        {
                            // The reply is split at the first '_' only: "MAKE_MODEL_X_" gives make
                            // "MAKE" and model "MODEL_X" after trimming underscores, and a reply
                            // with no '_' gets model "UNKNOWN".
                            var mms_label = resp.Split(@"_".ToCharArray(), 2);
                            var mms_mark =  mms_label[0];
                            var mms_mdel =  mms_label.Length > 1 ? mms_label[1].TrimEnd('_').TrimStart('_'):"UNKNOWN";
                            // Builds the same MMCResult shape the HTTP path returns, with a single
                            // label whose color is fixed to "UNKNOWN".
                            var result = new MMCResult(){status = "SUCCESS", response = new List<MMCResponse>{new MMCResponse(){image     = new MMCImage()
                            {
                                OBJECT_FOUND_STATUS = null
                            },labels = new List<MMCLabel>
                            {
                                    new MMCLabel()
                                    {
                                        make  = mms_mark,
                                        model = mms_mdel,
                                        ColorCategory = "UNKNOWN"
                                    }
                                }
                            }}
                            };  
                          

                            return result;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Connection, serialization and binder errors are logged and the method returns
                // null instead of throwing, unlike the HTTP path.
                _logger.Error(ex,"Error processing MMC");
            }
            // Also reached when the reply is blank.
            return null;
        }
        
        public MMCResult DoProcess(AlprPlate plate)
        {
            // Null means no result: no processor was configured, or the TCP path failed or got a
            // blank reply; failures on the HTTP path surface as exceptions instead.
            switch (_processer)
            {
                case Processer.NONE:    return null;
                case Processer.ORPIX:   return DoProcessOrpix(plate);
                case Processer.PELRARIX:  return DoProcessPelrarix(plate);
                default: return null;
            } 
        }

        private MMCResult DoProcessOrpix(AlprPlate plate)
        {
            try
            {
                // Null here means the plate center lies outside the image, so the whole OCR image
                // is sent.
                var vehicleImage = ExtractVehicleImage(plate.ImageOcr, plate.PlatePosition);
                if (vehicleImage == null)
                {
                    vehicleImage = plate.ImageOcr;
                }
                // Timeout is 1.5 s (1 second and 500 ms), the same as for the color request.
                var request = new HttpRequest($"{_ServerUrl.TrimEnd('/')}/api/classify_image/dmmr_all/")
                {
                    Method         = HttpMethod.Post,
                    RequestTimeout = new TimeSpan(0, 0, 0, 1, 500)
                };
                request.Headers.Add("Authorization", $"Token {_TokenId}");
                request.AddFormUpload("file", "image.jpg", vehicleImage.GetImageBytesAs(VxImage.ImageType.VX_JPEG), "image/jpeg").GetAwaiter().GetResult();
                var response =  _httpClient.Post<MMCResult>(request).GetAwaiter().GetResult();
                var result = response.Resource;
                // Status is compared ignoring case; any other status throws below and is wrapped
                // again by the outer catch.
                if (result.status.Equals("SUCCESS", StringComparison.CurrentCultureIgnoreCase))
                {
                    if (result.response[0].labels.Count > 0) {
                        foreach (MMCLabel label in result.response[0].labels) {
                            // Defaults are set first so labels keep "Unknown" and "0" when the
                            // color reply is not SUCCESS or its label count differs.
                            label.ColorCategory   = "Unknown";
                            label.ColorConfidence = "0";
                        }

                        var final_result = result.response[0].labels;
                        var request_color = new HttpRequest($"{_ServerUrl.TrimEnd('/')}/api/classify_image/class_car-color/")
                        {
                            Method = HttpMethod.Post,
                            RequestTimeout = new TimeSpan(0, 0, 0, 1, 500)
                        };
                        request_color.Headers.Add("Authorization", $"Token {_TokenId}");

                        
                        try
                        {
                            // The make/model labels go along as JSON in the "_regions" form field
                            // together with the same JPEG; colors come back as a parallel label
                            // list.
                            request_color.AddFormParameter("_regions", final_result.ToDefaultJson()).GetAwaiter().GetResult();
                            request_color.AddFormUpload("file", "image.jpg", vehicleImage.GetImageBytesAs(VxImage.ImageType.VX_JPEG), "image/jpeg").GetAwaiter().GetResult();
                            var response_color = _httpClient.Post<MMCResult>(request_color).GetAwaiter().GetResult();
                            var result_color = response_color.Resource;

                            if (result_color.status.Equals("SUCCESS", StringComparison.InvariantCultureIgnoreCase)) {
                                // Colors are copied only when both lists have the same length;
                                // then label i takes Category and Confidence of color label i.
                                if (result_color.response[0].labels.Count == result.response[0].labels.Count) { // Todo ok
                                    for (int i = 0; i < result_color.response[0].labels.Count; i++) {
                                        result.response[0].labels[i].ColorCategory   =  result_color.response[0].labels[i].Category;
                                        result.response[0].labels[i].ColorConfidence = result_color.response[0].labels[i].Confidence;
                                    }
                                }
                            }

                        }
                        catch (Exception ex)
                        {
                           // A failure in the color step becomes an exception that the outer catch
                           // wraps again, so its message gains both the MMC-2 and MMC-1 prefixes.
                           throw new Exception("MmcConnector: Exception caught processing MMC-1: " + ex.Message);
                        }
                        return result;
                    }
                } else {
                    throw new Exception("MmcConnector: Error processing MMC: " + result.status);
                }

            }
            catch (Exception ex) {
                // Every failure on this path leaves as a plain Exception carrying only the inner
                // message; the original exception is not attached.
                throw new Exception("MmcConnector: Exception caught processing MMC-2: " + ex.Message);
            }
            // Reached only when the status is SUCCESS but the first response has no labels.
            return null;
        }

        private VxImage ExtractVehicleImage(VxImage src_image, int[] pp) {
            // pp holds corner coordinates x1, y1, x2, y2, not a width and height.
            var plateRect   = new Rectangle(pp[0], pp[1],pp[2] - pp[0],pp[3] - pp[1]);
            var plateCenter = new Point(plateRect.Left + plateRect.Width/2 ,plateRect.Top + plateRect.Height/2);
            //Para evitar problemas
            if (plateCenter.X < src_image.Width && plateCenter.Y < src_image.Height)
            {
                // hRectangle is used as the crop width and wRectanlge as its height, so the crop
                // is 3.5 plate widths tall, 1.3 times as wide, and reaches 0.7 of its height above
                // the plate center. Example: plate (400,500)-(500,530) has center (450,515), so
                // the crop starts at (223,270) and is 455 by 350 pixels.
                var wRectanlge = (int)(3.5 * plateRect.Width);
                var hRectangle = (int)(1.3 * wRectanlge);
                var left = Math.Max(0, plateCenter.X - hRectangle / 2);
                var top  = Math.Max(0, (int)(plateCenter.Y - 0.7 * wRectanlge));
                // Left and top are clamped at 0 and the size is cut at the image edges, so near a
                // border the crop shrinks rather than shifts.
                var vehicleRect = new Rectangle(left, top, Math.Min(hRectangle, src_image.Width - left), Math.Min(wRectanlge, src_image.Height - top));
                return src_image.CreateImageRegion(vehicleRect,src_image.GetImageType);
            }
            return null;
        }
    }
}
