using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Cache;
using Pelrarix.Common.Serializer;

namespace Pelrarix.Common.Http
{
    public enum HttpMethod
    {
        GET,
        POST,
        PUT,
        DELETE,
        Post = POST
    }

    /// <summary>An absolute URL; an invalid one throws.</summary>
    public class HttpUri
    {
        public HttpUri(string url)
        {
            Uri = new Uri(url, UriKind.Absolute);
        }

        public Uri Uri { get; private set; }

        public override string ToString()
        {
            return Uri.AbsoluteUri;
        }
    }

    public class HttpHeader : Dictionary<string, string>
    {
        public HttpHeader() : base(StringComparer.OrdinalIgnoreCase)
        {
        }

        public string ContentType
        {
            get { return TryGetValue("Content-Type", out var value) ? value : null; }
            set { this["Content-Type"] = value; }
        }
    }

    public class HttpRequest
    {
        private readonly List<Tuple<string, string, byte[], string>> _formData = new List<Tuple<string, string, byte[], string>>();

        public HttpRequest(string url)
        {
            Url = new HttpUri(url);
            Headers = new HttpHeader();
        }

        public HttpUri Url { get; private set; }
        public HttpMethod Method { get; set; }
        public HttpHeader Headers { get; private set; }
        public byte[] ContentData { get; set; }
        public TimeSpan RequestTimeout { get; set; }

        public void SetContent(string data)
        {
            ContentData = Encoding.UTF8.GetBytes(data);
        }

        public void AddBasicAuthentication(string username, string password)
        {
            Headers["Authorization"] = "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(username + ":" + password));
        }

        public Task AddFormParameter(string name, string value)
        {
            _formData.Add(Tuple.Create(name, (string)null, Encoding.UTF8.GetBytes(value), (string)null));
            return Task.CompletedTask;
        }

        public Task AddFormUpload(string name, string fileName, byte[] data, string contentType)
        {
            _formData.Add(Tuple.Create(name, fileName, data, contentType));
            return Task.CompletedTask;
        }

        public async Task AddFormUpload(string name, string fileName, string path, string contentType)
        {
            using (var file = File.OpenRead(path))
            using (var data = new MemoryStream())
            {
                await file.CopyToAsync(data).ConfigureAwait(false);
                await AddFormUpload(name, fileName, data.ToArray(), contentType).ConfigureAwait(false);
            }
        }

        /// <summary>The form fields and files, as a multipart/form-data body.</summary>
        internal void WriteForm()
        {
            if (_formData.Count == 0) return;
            var boundary = "----------" + Guid.NewGuid().ToString("N");
            var body = new MemoryStream();
            foreach (var part in _formData)
            {
                var head = "--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + part.Item1 + "\""
                           + (part.Item2 != null ? "; filename=\"" + part.Item2 + "\"\r\nContent-Type: " + part.Item4 : "") + "\r\n\r\n";
                body.Write(Encoding.UTF8.GetBytes(head), 0, Encoding.UTF8.GetByteCount(head));
                body.Write(part.Item3, 0, part.Item3.Length);
                body.Write(Encoding.UTF8.GetBytes("\r\n"), 0, 2);
            }
            var end = Encoding.UTF8.GetBytes("--" + boundary + "--\r\n");
            body.Write(end, 0, end.Length);
            ContentData = body.ToArray();
            Headers.ContentType = "multipart/form-data; boundary=" + boundary;
        }
    }

    public class HttpResponse
    {
        public HttpResponse(HttpRequest request, HttpStatusCode statusCode, string content)
        {
            Request = request;
            StatusCode = statusCode;
            Content = content;
        }

        public HttpRequest Request { get; private set; }
        public HttpStatusCode StatusCode { get; private set; }
        public string Content { get; private set; }

        public bool HasHttpError
        {
            get { return (int)StatusCode >= 400; }
        }

        public override string ToString()
        {
            return string.Format("Req: [{0}] {1}: {2}.{3} ({4} bytes)", Request.Method, Request.Url, (int)StatusCode, StatusCode, Content.Length);
        }
    }

    public class HttpResponse<T> : HttpResponse
    {
        public HttpResponse(HttpResponse response)
            : base(response.Request, response.StatusCode, response.Content)
        {
            if (!HasHttpError) Resource = Json.Deserialize<T>(Content);
        }

        public T Resource { get; private set; }
    }

    public class HttpException : Exception
    {
        public HttpException(HttpResponse response)
            : base("HTTP request failed: " + response)
        {
            Response = response;
        }

        public HttpResponse Response { get; private set; }
    }

    public interface IHttpClient
    {
        Task<HttpResponse<T>> Get<T>(HttpRequest request);
        Task<HttpResponse> Post(HttpRequest request);
        Task<HttpResponse<T>> Post<T>(HttpRequest request);
    }

    public class HttpClient : IHttpClient
    {
        private readonly Logger _logger;

        public HttpClient(Logger logger, ICacheManager cacheManager)
        {
            _logger = logger;
        }

        public async Task<HttpResponse<T>> Get<T>(HttpRequest request)
        {
            request.Method = HttpMethod.GET;
            return new HttpResponse<T>(await Execute(request).ConfigureAwait(false));
        }

        public Task<HttpResponse> Post(HttpRequest request)
        {
            request.Method = HttpMethod.POST;
            return Execute(request);
        }

        public async Task<HttpResponse<T>> Post<T>(HttpRequest request)
        {
            return new HttpResponse<T>(await Post(request).ConfigureAwait(false));
        }

        private async Task<HttpResponse> Execute(HttpRequest request)
        {
            request.WriteForm();
            var web = (HttpWebRequest)WebRequest.Create(request.Url.Uri);
            web.Method = request.Method.ToString().ToUpperInvariant();
            if (request.RequestTimeout > TimeSpan.Zero) web.Timeout = (int)request.RequestTimeout.TotalMilliseconds;
            foreach (var header in request.Headers)
            {
                if (header.Key.Equals("Content-Type", StringComparison.OrdinalIgnoreCase)) web.ContentType = header.Value;
                else web.Headers[header.Key] = header.Value;
            }
            if (request.ContentData != null)
            {
                web.ContentLength = request.ContentData.Length;
                using (var body = await web.GetRequestStreamAsync().ConfigureAwait(false))
                {
                    await body.WriteAsync(request.ContentData, 0, request.ContentData.Length).ConfigureAwait(false);
                }
            }
            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)await web.GetResponseAsync().ConfigureAwait(false);
            }
            catch (WebException e) when (e.Response != null)
            {
                response = (HttpWebResponse)e.Response;
            }
            using (response)
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var result = new HttpResponse(request, response.StatusCode, await reader.ReadToEndAsync().ConfigureAwait(false));
                _logger.Debug(result.ToString());
                return result;
            }
        }
    }
}
