/*
 * Opens a Skidata barrier over TCP. It resolves the actuator's IP field to one or more addresses
 * and tries each in turn until one connects. It then sends a command built from the channel and
 * reads one reply. An 8-byte reply carries a two-digit code: code 1 returns true, and every other
 * outcome returns false.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class SkidataController : IController
    {
        private readonly Logger _logger;

        public SkidataController(Logger logger)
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
            IPAddress ip;
            IPHostEntry hostEntry = null;
            // A literal address is used directly, with no DNS lookup.
            if (IPAddress.TryParse(actuator.IP, out ip))
            {
                hostEntry = new IPHostEntry();
                hostEntry.AddressList = new[] { ip };
            }
            else
            {
                // Any other value is resolved through DNS. An exception thrown here is outside the
                // try below and reaches the caller.
                hostEntry = Dns.GetHostEntry(actuator.IP);
            }

            // Addresses are tried in the order the resolver returns them; the first one that
            // connects decides the result.
            foreach (IPAddress ipAddr in hostEntry.AddressList)
            {
                IPEndPoint remoteEndPoint = new IPEndPoint(ipAddr, actuator.Port);
                Socket socket = new Socket(remoteEndPoint.AddressFamily,
                                           SocketType.Stream, ProtocolType.Tcp);
                try
                {
                    // A connect failure throws into the empty catch, so the loop moves on to the
                    // next address.
                    socket.Connect(remoteEndPoint);
                    if (socket.Connected)
                    {
                        _logger.Trace("Connected to Skidata barrier");

                        // Build the command
                        string loginCmd = String.Format("{0}P01", actuator.Channel.ToString("00000"));

                        // Channel is padded to five digits with P01 appended: Channel 42 gives
                        // 00042P01, sent between single bytes 0x02 and 0x03.
                        _logger.Trace("Sending to Skidata barrier: {0}", loginCmd);

                        // Send open one barrier
                        socket.Send(new byte[] { 0x02 });
                        // Reads one reply of up to 2000 bytes after the three sends.
                        socket.Send(Encoding.ASCII.GetBytes(loginCmd));
                        socket.Send(new byte[] { 0x03 });

                        // Get the answer
                        byte[] rcv = new byte[2000];

                        int sizeReceive = socket.Receive(rcv);

                        _logger.Trace("Recieved response: {0} bytes", sizeReceive);
                        _logger.Trace("Message is: {0}", BitConverter.ToString(rcv, 0, sizeReceive));

                        // Only an 8-byte reply is parsed, and any other length returns false. The
                        // code is the two ASCII characters at offsets 5 and 6: 01 parses to 1.
                        if (sizeReceive != 8)
                        {
                            _logger.Error("Unknown response: {0}", BitConverter.ToString(rcv, 0, sizeReceive));
                            socket.Close();
                            return false;
                        }

                        // parse response
                        int resp = Convert.ToInt32(Encoding.ASCII.GetString(rcv, 5, 2));

                        // Non-digit characters make Convert.ToInt32 throw, and the catch then
                        // tries the next address.
                        switch (resp)
                        {
                            case 1:
                                _logger.Debug("Barrier open correctly");
                                return true;
                            case 2:
                                _logger.Error("Unknown Skidata ID");
                                return false;
                            case 99:
                                _logger.Error("Unknown error. Error code 99.");
                                return false;
                            default:
                                _logger.Error("Unexpected error code {0}", resp);
                                return false;
                        }
                    }
                }
                catch (Exception)
                {
                    // Just continue loop
                }
                finally
                {
                    // Runs on every exit from the try, including the returns inside the switch, so
                    // each socket is closed.
                    socket.Close();
                }
            }

            // Reached only when no address connected and returned a result, or when the resolver
            // returned no addresses.
            _logger.Error("Error sending command to Skidata actuator. No valid host.");
            return false;
        }
    }
}
