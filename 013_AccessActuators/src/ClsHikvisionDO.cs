/*
 * Drives a network device's first output port with HTTP PUT requests that carry XML bodies.
 * Initialize saves the address, port, credentials and pulse duration and uploads the port's
 * power-on configuration; Trigger drives the output high, waits duration milliseconds and drives
 * it low. Trigger relies on the fields that Initialize stored. Any exception is caught, the method
 * returns false, and its message is saved in LastErrorMessage.
 */
using System;
using System.Text;
using System.IO;
using System.Net;
using System.Web;
using System.Threading;

namespace Access_Actuators
{
    public class ClsHikvisionDO : IAccessActuators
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
        /// <summary>
        /// Used twice: as pulseDuration in the uploaded configuration and as the Thread.Sleep
        /// length in Trigger.
        /// </summary>
        int duration = 555;
        
        public ClsHikvisionDO()
        {
            
        }

        /// <summary>
        /// Unlike Trigger, this sends its request even when user or password is empty. The body
        /// sets default state low, output state pulse and a pulseDuration taken from duration;
        /// duration 500, for example, yields &lt;pulseDuration&gt;500&lt;/pulseDuration&gt;.
        /// Returns true once the response arrives; an error status makes GetResponse throw
        /// WebException, which gives false.
        /// </summary>
        public bool Initialize(string ipAddress, int port, string user, string password, int duration)
        {

            bool result = true;
            this.ipAddress = ipAddress;
            this.port = port;
            this.user = user;
            this.password = password;
            this.duration = duration;

            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create("http://" + ipAddress + ":" + port + "/ISAPI/System/IO/outputs/1");
                request.Credentials = new NetworkCredential(user, password);
                request.ContentType = "application/x-www-form-urlencoded";
                request.Method = "PUT";

                string xmlPost = string.Empty;
                xmlPost += "<?xml version=\"1.0\" encoding=\"UTF-8\"?>";
                xmlPost += "<IOOutputPort version=\"2.0\" xmlns=\"http://www.isapi.org/ver20/XMLSchema\">";
                xmlPost += "<id>1</id>";
                xmlPost += "<PowerOnState><defaultState>low</defaultState><outputState>pulse</outputState>";
                xmlPost += "<pulseDuration>" + duration + "</pulseDuration></PowerOnState>";
                xmlPost += "<name>OutputRelay</name>";
                xmlPost += "</IOOutputPort>";

                byte[] data = Encoding.UTF8.GetBytes(xmlPost);
                request.ContentLength = data.Length;
                Stream _stream = request.GetRequestStream();
                _stream.Write(data, 0, data.Length);
                _stream.Close();
                WebResponse response = request.GetResponse();
                Stream stream = response.GetResponseStream();
                response.Close();
                result = true;
           
            }
            catch (Exception ex)
            {
                result = false;
                lastErrorMessage = ex.Message;
            }

            return result;
        }

       

        /// <summary>
        /// Needs a non-empty user and password, otherwise it returns false without sending a
        /// request. Sends high, blocks the calling thread for duration milliseconds, then sends
        /// low. Returns true only if both requests complete, because an exception in the low
        /// request reaches the catch after result was set true and replaces it with false.
        /// </summary>
        public bool Trigger()
        {
            bool result = false;
            try
            {
                if (user != string.Empty && password != string.Empty)
                {
                    HttpWebRequest request = (HttpWebRequest)WebRequest.Create("http://" + ipAddress + ":" + port + "/ISAPI/System/IO/outputs/1/trigger");
                    request.Credentials = new NetworkCredential(user, password);
                    request.ContentType = "application/x-www-form-urlencoded";
                    request.Method = "PUT";

                    string xmlPost = string.Empty;
                    xmlPost += "<?xml version=\"1.0\" encoding=\"UTF-8\"?>";
                    xmlPost += "<IOPortData xmlns=\"http://www.isapi.org/ver20/XMLSchema\">";
                    xmlPost += "<outputState>high</outputState>";
                    xmlPost += "</IOPortData>";
                    

                    byte[] data = Encoding.UTF8.GetBytes(xmlPost);
                    request.ContentLength = data.Length;
                    Stream _stream = request.GetRequestStream();
                    _stream.Write(data, 0, data.Length);
                    _stream.Close();
                    WebResponse response = request.GetResponse();
                    Stream stream = response.GetResponseStream();
                    response.Close();
                    result = true;


                    // wait until pulse length
                    System.Threading.Thread.Sleep(duration);

                    // reset the digital output
                    HttpWebRequest requestt = (HttpWebRequest)WebRequest.Create("http://" + ipAddress + ":" + port + "/ISAPI/System/IO/outputs/1/trigger");
                    // A fresh request object is needed because an HttpWebRequest can be sent only
                    // once; this one drives the output back to low.
                    requestt.Credentials = new NetworkCredential(user, password);
                    requestt.ContentType = "application/x-www-form-urlencoded";
                    requestt.Method = "PUT";

                    xmlPost = string.Empty;
                    xmlPost += "<?xml version=\"1.0\" encoding=\"UTF-8\"?>";
                    xmlPost += "<IOPortData xmlns=\"http://www.isapi.org/ver20/XMLSchema\">";
                    xmlPost += "<outputState>low</outputState>";
                    xmlPost += "</IOPortData>";

                    data = Encoding.UTF8.GetBytes(xmlPost);
                    requestt.ContentLength = data.Length;
                    Stream _streamt = requestt.GetRequestStream();
                    _streamt.Write(data, 0, data.Length);
                    _streamt.Close();
                    WebResponse responset = requestt.GetResponse();
                    Stream streamt = responset.GetResponseStream();
                    responset.Close();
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
