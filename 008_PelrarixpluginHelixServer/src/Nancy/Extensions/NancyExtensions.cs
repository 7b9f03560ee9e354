using System;
using System.IO;
using Nancy.Responses;

namespace Pelrarix.plugin.HelixServer.Nancy.Extensions
{
    /// <summary>JSON in and out of Nancy requests and responses (not written yet).</summary>
    public static class NancyExtensions
    {
        public static T FromJson<T>(this Stream body)
        {
            throw new NotImplementedException();
        }

        public static JsonResponse<T> AsResponse<T>(this T model)
        {
            throw new NotImplementedException();
        }
    }
}
