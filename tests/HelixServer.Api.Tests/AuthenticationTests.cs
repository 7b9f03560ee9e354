using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;
using Xunit;

namespace HelixServer.Api.Tests
{
    [Collection("Api")]
    public class AuthenticationTests
    {
        private readonly ApiHost _host;

        public AuthenticationTests(ApiHost host)
        {
            _host = host;
        }

        private async Task<HttpResponseMessage> Login(string username, string password)
        {
            using (var client = _host.Client())
            {
                return await client.PostAsync("login", new FormUrlEncodedContent(new Dictionary<string, string> { { "username", username }, { "password", password } }));
            }
        }

        private static string Cookie(HttpResponseMessage response)
        {
            return response.Headers.TryGetValues("Set-Cookie", out var values) ? values.Single().Split(';')[0] : null;
        }

        private async Task<HttpStatusCode> ZonesWithCookie(string cookie)
        {
            using (var client = _host.Client())
            {
                client.DefaultRequestHeaders.Add("Cookie", cookie);
                return (await client.GetAsync("api/zone")).StatusCode;
            }
        }

        [Fact]
        public async Task Login_page_posts_to_login_whose_cookie_opens_the_API_until_logout()
        {
            using (var client = _host.Client())
            {
                var page = await client.GetAsync("login");
                Assert.Equal("text/html", page.Content.Headers.ContentType.MediaType);
                Assert.Contains("<form method=\"post\" action=\"login\"", await page.Content.ReadAsStringAsync());
                Assert.Equal(HttpStatusCode.NotFound, (await client.GetAsync("api/nothing")).StatusCode);
            }

            var login = await Login("admin", "admin");
            Assert.Equal(HttpStatusCode.SeeOther, login.StatusCode);
            Assert.Equal(_host.BaseUrl + "/", login.Headers.Location.ToString());
            var cookie = Cookie(login);
            Assert.StartsWith("_ncfa=", cookie);
            Assert.Equal(HttpStatusCode.OK, await ZonesWithCookie(cookie));
            // Saving one's own profile without a new password keeps the session.
            using (var client = _host.Client())
            {
                client.DefaultRequestHeaders.Add("Cookie", cookie);
                await client.Send(HttpMethod.Put, "api/user/1", new { id = 1, username = "admin", claims = new[] { "Admin" }, language = "en" }, HttpStatusCode.Accepted);
            }
            Assert.Equal(HttpStatusCode.OK, await ZonesWithCookie(cookie));

            using (var client = _host.Client())
            {
                client.DefaultRequestHeaders.Add("Cookie", cookie);
                var logout = await client.GetAsync("logout");
                Assert.Equal(HttpStatusCode.SeeOther, logout.StatusCode);
                Assert.Equal("_ncfa=", Cookie(logout));
            }
            Assert.Equal(HttpStatusCode.Unauthorized, await ZonesWithCookie(cookie));
            Assert.Equal(HttpStatusCode.Unauthorized, await ZonesWithCookie("_ncfa=" + Guid.Empty));
        }

        [Fact]
        public async Task SignalR_connection_is_served_under_the_API_base()
        {
            using (var client = _host.Client())
            {
                var negotiate = await client.Get("signalr/negotiate?clientProtocol=1.5");
                Assert.Equal("/helix6/signalr", (string)negotiate["Url"]);
            }
        }

        [Fact]
        public async Task Wrong_passwords_up_to_the_maximum_lock_the_user_out()
        {
            using (var admin = _host.Admin())
            {
                await admin.Send(HttpMethod.Post, "api/user", new { username = "locky", password = "secret", claims = new[] { "Basic" }, language = "en" }, HttpStatusCode.Created);
            }

            var wrong = await Login("locky", "wrong");
            Assert.Equal(HttpStatusCode.SeeOther, wrong.StatusCode);
            Assert.EndsWith("/helix6/login?returnUrl=&error=unknown", wrong.Headers.Location.ToString());
            Assert.Null(Cookie(wrong));
            await Login("locky", "wrong");
            await Login("locky", "wrong");
            Assert.Null(Cookie(await Login("locky", "secret")));
        }

        [Fact]
        public async Task API_key_or_Basic_credentials_open_the_API_and_claims_limit_a_non_admin()
        {
            using (var anonymous = _host.Client())
            using (var wrongKey = _host.Client("nokey"))
            using (var admin = _host.Admin())
            {
                Assert.Equal(HttpStatusCode.Unauthorized, (await anonymous.GetAsync("api/zone")).StatusCode);
                Assert.Equal(HttpStatusCode.Unauthorized, (await wrongKey.GetAsync("api/zone")).StatusCode);
                var viewer = await admin.Send(HttpMethod.Post, "api/user", new { username = "viewer", password = "pw", claims = new[] { "Basic" }, language = "en" }, HttpStatusCode.Created);

                using (var client = _host.Client())
                {
                    client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Basic", Convert.ToBase64String(Encoding.UTF8.GetBytes("viewer:pw")));
                    await client.Get("api/camera");
                    await client.Send(HttpMethod.Post, "api/camera", new { name = "Mine", zoneId = 1 }, HttpStatusCode.Forbidden);
                    await client.Get("api/audit", HttpStatusCode.Forbidden);
                    await client.Get("api/serverconfig", HttpStatusCode.Forbidden);
                    await client.Send(HttpMethod.Put, "api/user/1", new { id = 1, username = "admin", claims = new[] { "Basic" }, language = "en" }, HttpStatusCode.Forbidden);
                    Assert.Equal("viewer", (string)(await client.Get("api/user")).Single()["username"]);
                }
                using (var client = _host.Client((string)viewer["apiKey"]))
                {
                    await client.Get("api/zone");
                }
                var list = await admin.Send(HttpMethod.Post, "api/platelist", new { name = "Admin's", color = "#ff0000", userIds = new int[0], zoneId = 1 }, HttpStatusCode.Created);
                var item = await admin.Send(HttpMethod.Post, "api/listitem", new { listId = (int)list["id"], plate = "CD5678", description = "Kept", activeFrom = DateTime.UtcNow, activeUntil = DateTime.UtcNow.AddYears(1) }, HttpStatusCode.Created);
                var lists = await admin.Send(HttpMethod.Post, "api/user", new { username = "listkeeper", password = "pw", claims = new[] { "Lists" }, language = "en" }, HttpStatusCode.Created);
                using (var client = _host.Client((string)lists["apiKey"]))
                {
                    item["description"] = "Changed";
                    await client.Send(HttpMethod.Put, "api/listitem/" + item["id"], item, HttpStatusCode.Forbidden);
                }
            }
        }
    }
}
