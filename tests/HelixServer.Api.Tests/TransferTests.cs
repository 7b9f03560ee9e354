using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Xunit;

namespace HelixServer.Api.Tests
{
    [Collection("Api")]
    public class TransferTests
    {
        private readonly ApiHost _host;

        public TransferTests(ApiHost host)
        {
            _host = host;
        }

        private static async Task<JArray> Upload(HttpClient client, string path, string csv)
        {
            var content = new MultipartFormDataContent { { new ByteArrayContent(Encoding.UTF8.GetBytes(csv)), "file", "upload.csv" } };
            var response = await client.PostAsync(path, content);
            var text = await response.Content.ReadAsStringAsync();
            Assert.True(response.StatusCode == HttpStatusCode.OK, path + ": " + text);
            return JArray.Parse(text);
        }

        private static async Task<string[]> Export(HttpClient client, string path)
        {
            var response = await client.GetAsync(path);
            Assert.Equal("text/csv", response.Content.Headers.ContentType.MediaType);
            return (await response.Content.ReadAsStringAsync()).Trim().Split('\n').Select(l => l.TrimEnd('\r')).ToArray();
        }

        [Fact]
        public async Task List_and_authorization_CSV_uploads_are_stored_and_exported_back()
        {
            using (var admin = _host.Admin())
            {
                var list = await admin.Send(HttpMethod.Post, "api/platelist", new { name = "Uploaded", color = "#0000ff", userIds = new int[0], zoneId = 1 }, HttpStatusCode.Created);
                var listId = (int)list["id"];
                var items = await Upload(admin, "api/listupload/" + listId,
                    "Plate;ActiveFrom;ActiveUntil;Description\nUP0001;2020-01-01T00:00:00;2030-01-01T00:00:00;First\nUP0002;2020-01-01T00:00:00;2030-01-01T00:00:00;Second\n");
                Assert.Equal(new[] { "UP0001", "UP0002" }, items.Select(i => (string)i["plate"]).OrderBy(p => p));

                var lines = await Export(admin, "api/listitem/export?" + Http.Filter(("listIds", new[] { listId })));
                Assert.Equal("Plate;ListId;ActiveFrom;ActiveUntil;Comments;Description;HitCount;LastDetection;Id", lines[0]);
                Assert.Equal(new[] { "UP0001;" + listId, "UP0002;" + listId }, lines.Skip(1).Select(l => string.Join(";", l.Split(';').Take(2))).OrderBy(l => l));
                await Upload(admin, "api/listupload/" + listId, string.Join("\n", lines).Replace(";First;", ";Renamed;"));
                Assert.Equal(2, (int)(await admin.Get("api/listitem?page=1&pageSize=10&" + Http.Filter(("description", "Renamed"))))["totalRecords"]
                    + (int)(await admin.Get("api/listitem?page=1&pageSize=10&" + Http.Filter(("description", "Second"))))["totalRecords"]);

                var schedule = await admin.Send(HttpMethod.Post, "api/schedule", new { description = "Always", activeFrom = DateTime.UtcNow, activeUntil = DateTime.UtcNow.AddYears(1), timeFrameIds = new[] { 1 }, authExpressionIds = new int[0] }, HttpStatusCode.Created);
                var zone = await admin.Send(HttpMethod.Post, "api/zone", new { name = "Uploads", scheduleIds = new[] { (int)schedule["id"] }, userIds = new int[0] }, HttpStatusCode.Created);
                var authorizations = await Upload(admin, "api/authupload", "activefrom;activeuntil;plate;description;comments\n2020-01-01;2030-01-01;AU0001;Van;\n");
                Assert.Equal((int)zone["id"], (int)authorizations.Single()["zoneSchedules"][0]["zoneId"]);

                lines = await Export(admin, "api/authorization/export?" + Http.Filter(("plate", "AU0001")));
                Assert.Equal("Plate;ActiveFrom;ActiveUntil;ZoneSchedules;ZoneIds;Description;Comments;Id", lines[0]);
                Assert.StartsWith("AU0001;2020-01-01T00:00:00", lines.Single(l => l.StartsWith("AU")));
            }
        }

        [Fact]
        public async Task Housekeeping_deletes_the_export_files_older_than_an_hour()
        {
            var folder = Path.Combine(_host.DataFolder, "Temp");
            Directory.CreateDirectory(folder);
            var old = Path.Combine(folder, "old.csv");
            var recent = Path.Combine(folder, "recent.csv");
            File.WriteAllText(old, "");
            File.WriteAllText(recent, "");
            File.SetLastWriteTimeUtc(old, DateTime.UtcNow.AddMinutes(-61));

            _host.Container.Resolve<ICommandQueueManager>().Push(new DeleteExportTempsCommand());

            var watch = Stopwatch.StartNew();
            while (File.Exists(old) && watch.Elapsed < TimeSpan.FromSeconds(10))
            {
                await Task.Delay(50);
            }
            Assert.False(File.Exists(old));
            Assert.True(File.Exists(recent));
        }

        [Fact]
        public async Task Each_API_call_is_audited_and_the_audit_is_searched_and_exported()
        {
            using (var admin = _host.Admin())
            {
                var marker = Guid.NewGuid().ToString("N");
                await admin.Get("api/section?page=1&pageSize=3&filterKey=" + marker);
                var filter = Http.Filter(("details", marker), ("action", "GET /api/section"));
                JToken audits = null;
                var watch = Stopwatch.StartNew();
                while ((audits = await admin.Get("api/audit?page=1&pageSize=5&sortKey=id&sortDir=desc&" + filter))["records"].Count() == 0 && watch.Elapsed < TimeSpan.FromSeconds(10))
                {
                    await Task.Delay(50);
                }
                var audit = audits["records"].Single();
                Assert.Equal(1, (int)audit["userId"]);
                Assert.Contains("\"PageSize\":3", (string)(await admin.Get("api/audit/" + (int)audit["id"]))["details"]);

                var lines = await Export(admin, "api/audit/export?" + filter);
                Assert.Equal(2, lines.Length);
                Assert.Contains(";GET /api/section;", lines[1]);
            }
        }
    }
}
