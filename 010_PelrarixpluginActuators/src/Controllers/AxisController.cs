/*
 * Triggers an Axis output by sending an HTTP GET to the device's output CGI. The channel and
 * period are placed in the query string. It returns true only for an OK response and logs and
 * returns false on a WebException.
 */
using System.IO;
using System.Net;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class AxisController : IController
    {
        private readonly Logger _logger;

        public AxisController(Logger logger)
        {
            _logger = logger;
        }

        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            string url = $"http://{actuator.IP}:{actuator.Port}/axis-cgi/io/output.cgi?action={actuator.Channel}:/{actuator.Period.ToString()}\\";
            WebRequest request = WebRequest.Create(url);

            // An empty User sends the request without credentials.
            if (actuator.User != "")
            {
                request.Credentials = new NetworkCredential(actuator.User, actuator.Password);
            }

            request.Method = "GET";

            try
            {
                _logger.Debug("Calling url: {0}", url);
                var response = request.GetResponse() as HttpWebResponse;
                var statusCode = response.StatusCode;

                response.Close();

                // Any status other than OK falls through to the final return false.
                if (statusCode == HttpStatusCode.OK)
                {
                    return true;
                }
            }
            catch (WebException ex)
            {
                _logger.Error("Error activating axis output " + url, ex);
                return false;
            }

            return false;
        }
    }
}
