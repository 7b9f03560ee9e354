using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using Xunit;

namespace HelixServer.Api.Tests
{
    [Collection("Api")]
    public class PlateTests
    {
        private readonly ApiHost _host;

        public PlateTests(ApiHost host)
        {
            _host = host;
        }

        private static async Task<int> PostPlate(HttpClient admin, int cameraId, string number)
        {
            var plate = await admin.Send(HttpMethod.Post, "api/plate", new
            {
                cameraId, plateNumber = number, originalPlateNumber = number, country = "es", originalCountry = "es", confidence = 90,
                takenOn = DateTime.UtcNow, envImageIds = new int[0], vehicleMaker = "", vehicleModel = "", vehicleColor = ""
            }, HttpStatusCode.Created);
            return (int)plate["id"];
        }

        [Fact]
        public async Task Posted_plate_is_searched_corrected_and_exported_but_neither_listed_whole_nor_deleted()
        {
            using (var admin = _host.Admin())
            {
                var id = await PostPlate(admin, 1, "PL4711");
                await admin.Send(HttpMethod.Post, "api/plate", new { cameraId = 2, plateNumber = "PL4711", originalPlateNumber = "PL4711", envImageIds = new int[0] }, HttpStatusCode.BadRequest);

                var found = await admin.Get("api/plate?page=1&pageSize=5&sortKey=takenOn&sortDir=desc&" + Http.Filter(("plate", "PL47*")));
                Assert.Equal(id, (int)found["records"].Single()["id"]);
                Assert.Equal("Reader 1", (string)found["records"][0]["cameraName"]);

                var plate = (JObject)await admin.Get("api/plate/" + id);
                plate["plateNumber"] = "PL4712";
                await admin.Send(HttpMethod.Put, "api/plate", plate, HttpStatusCode.Accepted);
                Assert.Equal("PL4712", (string)(await admin.Get("api/plate/" + id))["plateNumber"]);

                await admin.Get("api/plate", HttpStatusCode.Forbidden);
                await admin.Send(HttpMethod.Delete, "api/plate/" + id, null, HttpStatusCode.Forbidden);

                var export = await admin.GetAsync("api/plate/export?" + Http.Filter(("plate", "PL4712")));
                Assert.Equal("text/csv", export.Content.Headers.ContentType.MediaType);
                var lines = (await export.Content.ReadAsStringAsync()).Trim().Split('\n');
                Assert.StartsWith("CameraId;ZoneId;CameraName;", lines[0]);
                Assert.Contains(";PL4712;PL4711;", lines.Single(l => l.StartsWith("1;")));
            }
        }

        [Fact]
        public async Task Uploaded_image_gets_its_camera_overlay_and_lands_in_images_zip()
        {
            var folder = Path.Combine(_host.DataFolder, "images");
            Directory.CreateDirectory(folder);
            byte[] jpeg;
            using (var bitmap = new Bitmap(320, 240))
            using (var graphics = Graphics.FromImage(bitmap))
            using (var stream = new MemoryStream())
            {
                graphics.Clear(Color.Gray);
                bitmap.Save(stream, ImageFormat.Jpeg);
                jpeg = stream.ToArray();
            }

            using (var admin = _host.Admin())
            {
                await admin.Send(HttpMethod.Put, "api/platemanagerconfig", new { id = 1, imagePath = folder, processLocalPlateRead = true }, HttpStatusCode.Accepted);
                var camera = await admin.Send(HttpMethod.Post, "api/camera", new { name = "Overlay camera", plateReaderId = 1, zoneId = 1, overlayInfo = "GATE 7" }, HttpStatusCode.Created);
                var plateId = await PostPlate(admin, (int)camera["id"], "IMG123");
                var image = await admin.Send(HttpMethod.Post, "api/image", new { cameraId = (int)camera["id"], plateId, timestamp = DateTime.UtcNow }, HttpStatusCode.Created);
                var imageId = (int)image["id"];
                Assert.False((bool)image["hasFile"]);

                var content = new MultipartFormDataContent { { new ByteArrayContent(jpeg), "file", "image.jpg" } };
                var upload = await admin.PostAsync("api/imageupload/" + imageId, content);
                Assert.Equal(HttpStatusCode.OK, upload.StatusCode);
                Assert.True((bool)JObject.Parse(await upload.Content.ReadAsStringAsync())["hasFile"]);
                Assert.Equal(imageId, (int)(await admin.Get("api/plate/" + plateId))["ocrImageId"]);

                var stored = Directory.GetFiles(folder, "*.jpg", SearchOption.AllDirectories).Single();
                using (var bitmap = new Bitmap(stored))
                {
                    Assert.Contains(Enumerable.Range(0, 40).SelectMany(y => Enumerable.Range(0, 100).Select(x => bitmap.GetPixel(x, y))), p => p.R < 60 || p.R > 200);
                    Assert.InRange(bitmap.GetPixel(300, 200).R, 110, 150);
                }

                var zip = await admin.GetAsync("api/plate/images.zip?" + Http.Filter(("plate", "IMG123")));
                Assert.Equal("application/zip", zip.Content.Headers.ContentType.MediaType);
                using (var archive = new ZipArchive(await zip.Content.ReadAsStreamAsync()))
                {
                    Assert.Equal("ocrImage-" + imageId + ".jpg", archive.Entries.Single().Name);
                }
            }
        }
    }
}
