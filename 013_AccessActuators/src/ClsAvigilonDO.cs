/*
 * Controls a network device's digital output over HTTP. Initialize stores the address, port and
 * credentials and sends two configuration POSTs, and Trigger posts a request that fires output 0
 * using those stored fields, so Initialize must run first. Both methods send nothing and return
 * false when user or password is empty. Exceptions are caught, the method returns false, and the
 * message is kept in LastErrorMessage.
 */
using System;
using System.Text;
using System.IO;
using System.Net;
using System.Web;


namespace Access_Actuators
{
    public class ClsAvigilonDO : IAccessActuators
    {
        private string lastErrorMessage = string.Empty;
        public string LastErrorMessage
        {
            get { return lastErrorMessage; }
            set { lastErrorMessage = value; }
        }
        
        string ipAddress = string.Empty;
        int port = 555;
        string user = string.Empty;
        string password = string.Empty;
        
        public ClsAvigilonDO()
        {
            
        }

        /// <summary>
        /// Posts a fixed reset configuration, then a configuration whose output idle state and
        /// duration come from state and duration. For example, state 0 and duration 1000 make the
        /// second body contain "idleState":"0" and "duration":"1000". The fields are assigned
        /// before the try, so they keep the new values even when the requests fail.
        /// </summary>
        public bool Initialize(string ipAddress, int port, string user, string password, int state, int duration)
        {
            bool result = false;
            byte[] data = null;
            this.ipAddress = ipAddress;
            this.port = port;
            this.user = user;
            this.password = password;

            try
            {
                string _xmlDO = "{\"inputs\":[{\"defaultName\":\"Digital Input 1\",\"name\":\"Digital Input 1\",\"idleState\":\"1\"}],\"outputs\":[{\"defaultName\":\"Digital Output 1\",\"name\":\"Digital Output 1\",\"idleState\":\"" + state + "\",\"duration\":\"" + duration + "\"}]}";
                string _xmlDOReset = "{\"inputs\":[{\"defaultName\":\"Digital Input 1\",\"name\":\"Digital Input 1\",\"idleState\":\"1\"}],\"outputs\":[{\"defaultName\":\"Digital Output 1\",\"name\":\"Digital Output 1\",\"idleState\":\"1\",\"duration\":\"555\"}]}";

                // Reset the default state
                if (this.user != string.Empty && this.password != string.Empty)
                {
                    // A request counts as done only after GetResponse returns; an error status
                    // makes GetResponse throw WebException, which reaches the catch. The second
                    // POST is sent only if the reset POST succeeds.
                    HttpWebRequest requestr = (HttpWebRequest)WebRequest.Create("http://" + this.ipAddress + ":" + this.port + "/cgi-x/digitalio");
                    requestr.Credentials = new NetworkCredential(this.user, this.password);
                    requestr.ContentType = "application/x-www-form-urlencoded";
                    requestr.Method = "POST";

                    data = Encoding.UTF8.GetBytes(_xmlDOReset);
                    requestr.ContentLength = data.Length;
                    Stream _streamr = requestr.GetRequestStream();
                    _streamr.Write(data, 0, data.Length);
                    _streamr.Close();
                    WebResponse responser = requestr.GetResponse();
                    Stream streams = responser.GetResponseStream();
                    responser.Close();

                    HttpWebRequest request = (HttpWebRequest)WebRequest.Create("http://" + this.ipAddress + ":" + this.port + "/cgi-x/digitalio");
                    request.Credentials = new NetworkCredential(this.user, this.password);
                    request.ContentType = "application/x-www-form-urlencoded";
                    request.Method = "POST";

                    data = Encoding.UTF8.GetBytes(_xmlDO);
                    request.ContentLength = data.Length;
                    Stream _stream = request.GetRequestStream();
                    _stream.Write(data, 0, data.Length);
                    _stream.Close();
                    WebResponse response = request.GetResponse();
                    Stream stream = response.GetResponseStream();
                    response.Close();
                    // This is the only path that returns true; with empty credentials result stays
                    // false and no exception is raised.
                    result = true;

                 
                }
            }
            catch (Exception ex)
            {
                result = false;
                lastErrorMessage = ex.Message;
                // On this method's failures the message is also written to the console.
                Console.WriteLine(ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Sends the form body output=0 to the trigger endpoint at the stored address and port.
        /// Returns true once the response arrives, and false when credentials are empty or anything
        /// throws.
        /// </summary>
        public bool Trigger()
        {
            bool result = false;
            try
            {
                string _uri = "output=0";
                if (user != string.Empty && password != string.Empty)
                {
                    HttpWebRequest request = (HttpWebRequest)WebRequest.Create("http://" + ipAddress + ":" + port + "/cgi-x/trigger-digital-output");
                    request.Credentials = new NetworkCredential(user, password);
                    request.ContentType = "application/x-www-form-urlencoded";
                    request.Method = "POST";
                    
                    byte[] data = Encoding.UTF8.GetBytes(_uri);
                    request.ContentLength = data.Length;
                    Stream _stream = request.GetRequestStream();
                    _stream.Write(data, 0, data.Length);
                    _stream.Close();
                    WebResponse response = request.GetResponse();
                    Stream stream = response.GetResponseStream();
                    response.Close();
                    result = true;

                }
            }
            catch (Exception ex)
            {
                result = false;
                lastErrorMessage = ex.Message;
            }

            return result;
        }
    }
}
