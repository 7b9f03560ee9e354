using System.IO;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using Pelrarix.Common.Cache;
using Pelrarix.Common.Encryption;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Http;
using Pelrarix.Common.Instrumentation;
using Xunit;

namespace Pelrarix.Framework.Tests
{
    public class CommonTests
    {
        [Fact]
        public void Levenshtein_distance_counts_the_fewest_edits()
        {
            Assert.Equal(0, "ABC123".CheckLevenshteinDistance("ABC123"));
            Assert.Equal(1, "ABC123".CheckLevenshteinDistance("ABD123"));
            Assert.Equal(1, "ABC123".CheckLevenshteinDistance("AB123"));
            Assert.Equal(2, "".CheckLevenshteinDistance("AB"));
            Assert.Equal(3, "KITTEN".CheckLevenshteinDistance("SITTING"));
        }

        [Fact]
        public void Encrypted_text_reads_back_only_with_its_password_and_unchanged()
        {
            var secret = Encoding.UTF8.GetBytes("1234ABC");
            var sealed1 = AESThenHMAC.SimpleEncryptWithPassword(secret, "list password");

            Assert.Equal(secret, AESThenHMAC.SimpleDecryptWithPassword(sealed1, "list password"));
            Assert.Null(AESThenHMAC.SimpleDecryptWithPassword(sealed1, "other password"));
            sealed1[sealed1.Length / 2] ^= 1;
            Assert.Null(AESThenHMAC.SimpleDecryptWithPassword(sealed1, "list password"));
        }

        [Fact]
        public async Task Http_client_posts_with_basic_authentication_and_reports_http_errors()
        {
            var port = Loopback.FreePort();
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
                listener.Start();
                var served = Task.Run(() =>
                {
                    var context = listener.GetContext();
                    var body = new StreamReader(context.Request.InputStream).ReadToEnd();
                    var answer = Encoding.UTF8.GetBytes(context.Request.Headers["Authorization"] + "|" + context.Request.ContentType + "|" + body);
                    context.Response.OutputStream.Write(answer, 0, answer.Length);
                    context.Response.Close();
                });
                var client = new HttpClient(PelrarixLogger.GetLogger(typeof(HttpClient)), new CacheManager());
                var request = new HttpRequest("http://127.0.0.1:" + port + "/event") { Method = HttpMethod.POST };
                request.Headers.ContentType = "application/json";
                request.AddBasicAuthentication("user", "pass");
                request.SetContent("{\"plate\":\"1234ABC\"}");

                var response = await client.Post(request);
                await served;
                Assert.False(response.HasHttpError);
                Assert.Equal("Basic dXNlcjpwYXNz|application/json|{\"plate\":\"1234ABC\"}", response.Content);

                served = Task.Run(() =>
                {
                    var context = listener.GetContext();
                    context.Response.StatusCode = 500;
                    context.Response.Close();
                });
                var failing = new HttpRequest("http://127.0.0.1:" + port + "/fail");
                failing.SetContent("{}");
                var failed = await client.Post(failing);
                await served;
                Assert.True(failed.HasHttpError);
                Assert.Equal(HttpStatusCode.InternalServerError, failed.StatusCode);
            }
        }
    }
}
