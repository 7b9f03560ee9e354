using System.Collections.Generic;
using System.IO;
using System.Text;
using Nancy;
using Nancy.Responses;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using Pelrarix.Common.Serializer;

namespace Pelrarix.plugin.HelixServer.Nancy.Extensions
{
    /// <summary>JSON in and out of Nancy requests and responses (Newtonsoft; names in camel case on the way out).</summary>
    public static class NancyExtensions
    {
        private static readonly ISerializer Serializer = new NewtonsoftSerializer();

        /// <summary>The body read as JSON from its start (the default of T when it is empty).</summary>
        public static T FromJson<T>(this Stream body)
        {
            body.Position = 0;
            using (var reader = new StreamReader(body, Encoding.UTF8, true, 4096, true))
            {
                return Json.Deserialize<T>(reader.ReadToEnd());
            }
        }

        public static JsonResponse<T> AsResponse<T>(this T model)
        {
            return new JsonResponse<T>(model, Serializer);
        }

        private class NewtonsoftSerializer : ISerializer
        {
            private readonly JsonSerializer _serializer = JsonSerializer.Create(new JsonSerializerSettings { ContractResolver = new CamelCasePropertyNamesContractResolver() });

            public IEnumerable<string> Extensions
            {
                get { yield return "json"; }
            }

            public bool CanSerialize(string contentType)
            {
                return contentType.Contains("json");
            }

            public void Serialize<TModel>(string contentType, TModel model, Stream outputStream)
            {
                using (var writer = new StreamWriter(outputStream, new UTF8Encoding(false), 4096, true))
                {
                    _serializer.Serialize(writer, model);
                }
            }
        }
    }
}
