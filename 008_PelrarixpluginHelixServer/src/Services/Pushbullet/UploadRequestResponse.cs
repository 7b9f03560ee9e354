/*
 * Holds the upload-request reply. UploadFile posts the file to upload_url and returns file_url for
 * the push.
 */
namespace Pelrarix.plugin.HelixServer.Services.Pushbullet
{
    public class UploadRequestResponse
    {
        public string file_name { get; set; }
        public string file_type { get; set; }
        public string file_url { get; set; }
        public string upload_url { get; set; }
    }
}
