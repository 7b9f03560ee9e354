using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Pelrarix.Core.PlateReaders;
using Pelrarix.Framework.Tests;
using Xunit;

namespace HelixServer.Api.Tests
{
    /// <summary>
    /// The framework started in this process as the host example starts it, with the HelixServer plug-in beside the
    /// tests, on databases of its own and its API on a free loopback port; two plate readers in the core database
    /// (so the API's first start seeds cameras 1 and 3 as their readers and 2 as the first one's environment).
    /// </summary>
    public class ApiHost : TestHost
    {
        public const string CoreDb = "pelrarix_api_core";
        public const string HelixDb = "pelrarix_api_helix6";

        public ApiHost()
        {
            BaseUrl = FreeHelixUrl();
            Start(CoreDb, HelixDb, BaseUrl, c =>
            {
                c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader", EnvironmentImagesNumber = 1 });
                c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader" });
            });
            WaitFor(() => 3L.Equals(TestDb.Scalar(HelixDb, "SELECT COUNT(*) FROM \"Cameras\"")), 60);
            AdminApiKey = (string)TestDb.Scalar(HelixDb, "SELECT \"ApiKey\" FROM \"Users\" WHERE \"Id\" = 1");
        }

        public string BaseUrl { get; }
        public string AdminApiKey { get; }

        /// <summary>A client of the API (no redirect followed), with the API key header when one is given.</summary>
        public HttpClient Client(string apiKey = null, HttpClientHandler handler = null)
        {
            var client = new HttpClient(handler ?? new HttpClientHandler { AllowAutoRedirect = false }) { BaseAddress = new Uri(BaseUrl + "/") };
            if (apiKey != null) client.DefaultRequestHeaders.Add("X-Api-Key", apiKey);
            return client;
        }

        public HttpClient Admin() => Client(AdminApiKey);
    }

    public static class Http
    {
        public static StringContent Body(object resource) => new StringContent(JsonConvert.SerializeObject(resource), Encoding.UTF8, "application/json");

        /// <summary>Sends and checks the status; the JSON answer (null when empty).</summary>
        public static async Task<JToken> Send(this HttpClient client, HttpMethod method, string path, object resource = null, HttpStatusCode expected = HttpStatusCode.OK)
        {
            var request = new HttpRequestMessage(method, path) { Content = resource == null ? null : Body(resource) };
            using (var response = await client.SendAsync(request).ConfigureAwait(false))
            {
                var text = await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                Assert.True(expected == response.StatusCode, $"{method} {path}: {(int)response.StatusCode} {text}");
                return text.Length == 0 ? null : JToken.Parse(text);
            }
        }

        /// <summary>The query of the API's filters: the JSON list of their keys and the one of their values, each in JSON.</summary>
        public static string Filter(params (string Key, object Value)[] filters)
        {
            return "filterKey=" + Uri.EscapeDataString(JsonConvert.SerializeObject(filters.Select(f => f.Key)))
                + "&filterValue=" + Uri.EscapeDataString(JsonConvert.SerializeObject(filters.Select(f => JsonConvert.SerializeObject(f.Value))));
        }

        public static Task<JToken> Get(this HttpClient client, string path, HttpStatusCode expected = HttpStatusCode.OK) => client.Send(HttpMethod.Get, path, null, expected);
    }

    [CollectionDefinition("Api")]
    public class ApiCollection : ICollectionFixture<ApiHost>
    {
    }
}
