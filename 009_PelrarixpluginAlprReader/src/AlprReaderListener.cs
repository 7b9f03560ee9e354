/*
 * Receives plate-read messages from ALPR clients over TCP and republishes them as events. Start
 * launches a background task that binds a listening socket and loops, posting one asynchronous
 * accept at a time and rechecking a shared static running flag at least every five seconds. Stop
 * clears the flag and blocks until that task closes the socket. Each accepted connection is read
 * into a growing buffer until the client finishes sending. The bytes are then decoded once; a
 * plate message is published as a read event and, when whitelisted, also as an authorization
 * event.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Common.TPL;
using Pelrarix.Core.PlateReaders.Events;
using SyriRen;
using Logger = NLog.Logger;

namespace Pelrarix.plugin.AlprReader
{
    public interface IAlprReaderListener 
    {
        void Start();
        void Stop();
    }
    
    public class AlprReaderListener : IAlprReaderListener
    {
        private readonly IConfigService _configService;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;

        /// <summary>
        /// Static, so every instance shares one running flag; the accept loop and acceptCallback
        /// read it to decide whether to keep accepting.
        /// </summary>
        private static bool _isRunning;
        private static Socket _listener = null;

        // Thread signal.
        public static ManualResetEvent _allDone = new ManualResetEvent(false);

        private Task _task;

        public AlprReaderListener(IConfigService configService, IEventAggregator eventAggregator, Logger logger)
        {
            this._configService = configService;
            _eventAggregator = eventAggregator;
            this._logger = logger;
            _isRunning = false;
        }

        public void Start()
        {
            if (_isRunning == false)
            {
                // Start a worker thread which will host the listening socket; when
                // the listener is stopped it closes the socket and exits.
                _isRunning = true;
                // The task is kept so Stop can wait for the worker to close the socket.
                _task = Task.Run(() => { this.InnerStart(); }).LogExceptions();
            }
        }

        public void Stop()
        {
            // Clearing the flag lets the accept loop exit after its current wait of up to five
            // seconds, so Stop may block about that long.
            _isRunning = false;
            Task.WaitAll(_task);
            _logger.Info("Shutting down ALPRReader");
        }

        private void InnerStart()
        {
            // The delay comes before binding; if Stop runs during it, the check below returns
            // without opening a socket.
            Thread.Sleep(5000);
            if (!_isRunning) return;

            // The port comes from the AlprReaderPort setting, with 9100 as the fallback.
            int port = Convert.ToInt32(_configService.GetValue("AlprReaderPort", 9100, true));

            var hostEntry = Dns.GetHostEntry(Dns.GetHostName());
            try
            {
                // IPAddress.Any binds on all local IPv4 addresses.
                var localEndPoint = new IPEndPoint(IPAddress.Any, port);
                _listener = new Socket(localEndPoint.Address.AddressFamily, SocketType.Stream, ProtocolType.Tcp);
                _listener.Bind(localEndPoint);
                this._logger.Info("Socket open on port: {0}", port);
            }
            catch (Exception e)
            {
                this._logger.Error(e, "Error opening socket at port");
                // On a bind failure the flag and socket are reset so a later Start can try again,
                // and the task ends.
                _isRunning = false;
                _listener = null;
                return;
            }

            _listener.Listen(10);
            // signal starts true so the first pass posts an accept.
            var signal = true;

            while (_isRunning)
            {
                // Set the event to nonsignaled state.
                if (signal)
                {
                    _allDone.Reset();
                    // A new accept is posted only after acceptCallback has set the event, so at
                    // most one accept is outstanding.
                    _listener.BeginAccept(acceptCallback, _listener);
                }
                
                // WaitOne returns false on a five-second timeout; the loop then posts no new
                // accept and only rechecks the running flag, leaving the earlier accept pending.
                signal = _allDone.WaitOne(new TimeSpan(0, 0, 5));
            }

            _listener.Close();
        }

        // State object for reading client data asynchronously
        private class StateObject
        {
            // Client  socket.
            public Socket WorkSocket { get; set; }
            // Size of receive buffer.
            public int BufferSize { get; set; }
            // Receive buffer.
            public byte[] Buffer { get; set; }
            // Number of bytes received.
            public int Size { get; set; }

            public readonly IEventAggregator _eventAggregator;
            public readonly Logger _logger;

            /// <summary>
            /// Each connection starts with a 1,024,000-byte buffer; the aggregator and logger
            /// travel here because readCallback is static.
            /// </summary>
            public StateObject(IEventAggregator eventAggregator, Logger logger)
            {
                this.BufferSize = 1024000;
                this.Buffer = new byte[BufferSize];
                Size = 0;
                _eventAggregator = eventAggregator;
                _logger = logger;
            }
        }

        private void acceptCallback(IAsyncResult ar)
        {
            try
            {
                // Get the socket that handles the client request.
                var listener = (Socket) ar.AsyncState;
                // Once stopped, a completing accept is neither ended nor served.
                if (listener != null && _isRunning)
                {
                    var handler = listener.EndAccept(ar);

                    // Create the state object.
                    var state = new StateObject(_eventAggregator, _logger);
                    state.WorkSocket = handler;
                    handler.BeginReceive(state.Buffer, 0, state.BufferSize, 0,
                        readCallback, state);
                }
            }
            catch (Exception e)
            {
                this._logger.Error("Error accepting connection: {0}", e.Message);
            }
            finally
            {
                // Set in finally so the accept loop posts the next accept even when this one
                // failed.
                _allDone.Set();
            }
        }

        private static void readCallback(IAsyncResult ar)
        {
            var state = (StateObject)ar.AsyncState;
            var handler = state.WorkSocket;
            try
            {
                // Read data from the client socket.  
                int bytesRead = handler.EndReceive(ar);

                // A zero-byte read means the client has finished sending, so all bytes received so
                // far are treated as one message.
                if (bytesRead > 0)
                {
                    state.Size += bytesRead;
                    // Example: after 1,024,000 bytes the buffer doubles to 2,048,000, the old
                    // bytes are copied to its start, and the next receive fills from offset
                    // 1,024,000.
                    if (state.Size == state.BufferSize)
                    {
                        state._logger.Debug("Upgrading buffer size {0} to {1}", state.Size, state.BufferSize*2);
                        var newBuffer = state.Buffer;
                        state.Buffer = new byte[state.BufferSize*2];
                        state.BufferSize = state.BufferSize*2;
                        newBuffer.CopyTo(state.Buffer, 0);
                    }
                    // Appends after the bytes already held, asking for at most the remaining free
                    // space.
                    handler.BeginReceive(state.Buffer, state.Size, state.BufferSize - state.Size, 0,
                    readCallback, state);
                }
                else
                {
                    try
                    {
                        // Only the first Size bytes are decoded; the rest of the buffer is unused
                        // space.
                        var message = MsgBase.Decode(state.Buffer, state.Size);
                        var msg = message as MsgPlate;
                        if (msg != null)
                        {
                            // Publish it to the aggregator
                            var plate = msg.ToAlprPlate();
                            state._logger.Debug("Plate readed: {0}, ID: {1}, Height: {2}, {3}ms", plate.PlateNumber,
                                message.AlprId, plate.AvgDigitsHeight, (int)plate.ProcessingTimeOCR);
                            state._eventAggregator.PublishEvent(new PlateReadedEvent(plate, message.AlprId));
                            // The authorization event is published only for whitelisted plates,
                            // after the read event.
                            if (msg.IsInWhitelist)
                            {
                                state._eventAggregator.PublishEvent(new PlateAuthorizedEvent(plate, message.AlprId));
                            }
                        }
                        else
                        {
                            state._logger.Debug("Unexpected message {0}", message);
                        }
                    }
                    catch (Exception e)
                    {
                        state._logger.Error(e, "Error decoding message");
                    }
                    // The connection is closed after one message, whether decoding succeeded or
                    // not.
                    handler.Close();
                }
            }
            catch (Exception e)
            {
                // Errors from EndReceive or from posting the next receive end this connection's
                // read chain here.
                state._logger.Error(e, "Uncontroller error");
            }
        }
    }
}
