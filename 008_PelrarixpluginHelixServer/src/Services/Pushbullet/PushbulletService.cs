/*
 * Sends Pushbullet notifications and lists a user's devices over the Pushbullet v2 HTTP API,
 * sending the API key in the Access-Token header on each API call. Both public entry points first
 * ask the license checker for the PushBullet feature and return early when it is off, with
 * GetDevices giving null. SendNotification calls PreparePushRequests, which first uploads the
 * optional file through UploadFile and then builds one push per device, or a single push without a
 * device when none are given; each push is then posted in turn. Uploading takes two steps: an
 * upload-request call returns file_url and upload_url, then the file is posted as a form to
 * upload_url, and file_url is what the push carries.
 */
using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Common.Disk;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Http;
using Pelrarix.Common.Licensing;
using Pelrarix.Common.Serializer;

namespace Pelrarix.plugin.HelixServer.Services.Pushbullet
{
    public class PushbulletService : IPushbulletService
    {
        private readonly IHttpClient _httpClient;
        private readonly Logger _logger;
        private readonly IDiskProvider _diskProvider;
        private readonly ILicenseChecker _licenseChecker;
        /// <summary>
        /// Every call appends its path after TrimEnd('/'), so a trailing slash here would not
        /// produce a double slash.
        /// </summary>
        private static string PUSHBULLET_URL = "https://api.pushbullet.com/v2";

        public PushbulletService(IHttpClient httpClient, IDiskProvider diskProvider, ILicenseChecker licenseChecker, Logger logger)
        {
            _httpClient = httpClient;
            _diskProvider = diskProvider;
            _logger = logger;
            _licenseChecker = licenseChecker;
        }

        public async Task<List<PushbulletDevice>> GetDevices(string apiKey)
        {
            // Without the feature this returns null rather than an empty list, so callers must
            // handle null.
            if (!_licenseChecker.CheckFeature(Feature.PushBullet))
            {
                return null;
            }

            if (apiKey.IsNullOrWhiteSpace())
            {
                throw new Exception("Invalid ApiKey");
            }

            var request = new HttpRequest($"{PUSHBULLET_URL.TrimEnd('/')}/devices");
            request.Headers.Add("Access-Token", apiKey);
            request.Headers.ContentType = "application/json";

            var response = await
                _httpClient.Get<PushbulletDeviceResponse>(request).ConfigureAwait(false);

            // Entries missing either value are dropped, so every returned device has both an iden
            // usable as device_iden and a nickname.
            return response.Resource.devices.Where(c => c.iden.IsNotNullOrWhiteSpace() && c.nickname.IsNotNullOrWhiteSpace()).ToList();
        }

        /// <summary>
        /// The key is checked before any upload, so a blank key never reaches the network. The file
        /// is uploaded once and its URL is shared by every request built here.
        /// </summary>
        private async Task<List<PushRequest>> PreparePushRequests(string apiKey, List<string> devices, string title, string message, string path)
        {
            var uploadedFileUrl = "";

            if (apiKey.IsNullOrWhiteSpace())
            {
                throw new Exception("Invalid ApiKey");
            }

            if (path.IsNotNullOrWhiteSpace())
            {
                uploadedFileUrl = await UploadFile(apiKey, path).ConfigureAwait(false);
            }

            var result = new List<PushRequest>();
            // A null or empty device list yields exactly one push with no device_iden.
            if (devices == null || devices.Count == 0)
            {
                var req = new PushRequest
                {
                    body = message,
                    title = title,
                    type = PushTypes.note,
                    url = ""
                };

                // An uploaded file turns the note into a file push. Its type and name are fixed to
                // JPEG whatever file the path pointed at.
                if (uploadedFileUrl.IsNotNullOrWhiteSpace())
                {
                    req.type = PushTypes.file;
                    req.file_url = uploadedFileUrl;
                    req.file_type = "image/jpeg";
                    req.file_name = "image.jpeg";
                }
                result.Add(req);
            }
            else
            {
                // One request per entry, so ["a", "b"] gives two requests that differ only in
                // device_iden.
                foreach (var device in devices)
                {
                    var req = new PushRequest
                    {
                        body = message,
                        title = title,
                        type = PushTypes.note,
                        url = "",
                        device_iden = device
                    };

                    if (uploadedFileUrl.IsNotNullOrWhiteSpace())
                    {
                        req.type = PushTypes.file;
                        req.file_url = uploadedFileUrl;
                        req.file_type = "image/jpeg";
                        req.file_name = "image.jpeg";
                    }
                    result.Add(req);
                }
            }

            return result;
        }

        public async Task SendNotification(string apiKey, List<string> devices, string title, string message, string path)
        {
            if (!_licenseChecker.CheckFeature(Feature.PushBullet))
            {
                return;
            }

            var pushRequests = await
                PreparePushRequests(apiKey, devices, title, message, path).ConfigureAwait(false);

            // Pushes are posted one after another. The first non-200 status throws HttpException,
            // so later devices are not sent to while earlier ones already were.
            foreach (var pushRequest in pushRequests)
            {
                var request = new HttpRequest($"{PUSHBULLET_URL.TrimEnd('/')}/pushes");
                request.Headers.Add("Access-Token", apiKey);
                request.Headers.ContentType = "application/json";
                request.SetContent(pushRequest.ToJson());

                var response = await _httpClient.Post(request).ConfigureAwait(false);

                if (response.StatusCode != System.Net.HttpStatusCode.OK)
                {
                    throw new HttpException(response);
                }
            }
        }

        private async Task<string> UploadFile(string apiKey, string path)
        {
            if (apiKey.IsNullOrWhiteSpace())
            {
                throw new Exception("Invalid ApiKey");
            }

            // Checked before any HTTP call, so a missing file fails without requesting an upload
            // slot.
            if (!_diskProvider.FileExists(path))
            {
                throw new System.IO.FileNotFoundException("Invalid file to upload", path);
            }

            var request = new HttpRequest($"{PUSHBULLET_URL.TrimEnd('/')}/upload-request");
            request.Headers.Add("Access-Token", apiKey);
            request.Headers.ContentType = "application/json";
            // The announced file name and type are fixed, whatever the path holds.
            request.SetContent(new { file_name = "file.jpg", file_type = "image/jpeg" }.ToJson());

            var response = await
                _httpClient.Post<UploadRequestResponse>(request).ConfigureAwait(false);

            var result = response.Resource;

            // The second step goes to the upload_url the API returned, and no Access-Token header
            // is added to this request.
            var uploadRequest = new HttpRequest(result.upload_url);
            uploadRequest.Method = HttpMethod.POST;
            // Both the form field name and the file name come from the file_name in the reply.
            await uploadRequest.AddFormUpload(result.file_name, result.file_name, path, "application/octet-stream").ConfigureAwait(false);

            var uploadResponse = await _httpClient.Post(uploadRequest).ConfigureAwait(false);

            // Only 204 NoContent counts as success here, whereas a push post expects 200 OK.
            if (uploadResponse.StatusCode != System.Net.HttpStatusCode.NoContent)
            {
                throw new HttpException(uploadResponse);
            }

            // file_url, not upload_url, is the address later placed in the push.
            return result.file_url;
        }
    }
}
