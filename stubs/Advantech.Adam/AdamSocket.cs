// Stand-in for the ADAM I/O modules' .NET library (Advantech.Adam.dll, not served here): only the members that
// 013 AccessActuators calls, speaking Modbus TCP over a socket: read coils (0x01) and write a single coil (0x05),
// unit id 1, coil numbers 1-based as the library's callers give them (coil 17 is PDU address 16).
using System;
using System.Net.Sockets;

namespace Advantech.Adam
{
    public enum AdamType
    {
        Adam6000,
        Adam6200
    }

    public class AdamSocket
    {
        private Socket _socket;
        private int _connectTimeout, _sendTimeout, _receiveTimeout;
        private ushort _transaction;
        private readonly Modbus _modbus;

        public AdamSocket()
        {
            _modbus = new Modbus(this);
        }

        public AdamType AdamSeriesType { get; set; }

        public void SetTimeout(int connectTimeout, int sendTimeout, int receiveTimeout)
        {
            _connectTimeout = connectTimeout;
            _sendTimeout = sendTimeout;
            _receiveTimeout = receiveTimeout;
        }

        public bool Connect(string ip, ProtocolType protocolType, int port)
        {
            Disconnect();
            _socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, protocolType)
            {
                SendTimeout = _sendTimeout,
                ReceiveTimeout = _receiveTimeout
            };
            try
            {
                var pending = _socket.BeginConnect(ip, port, null, null);
                if (pending.AsyncWaitHandle.WaitOne(_connectTimeout))
                {
                    _socket.EndConnect(pending);
                    return true;
                }
            }
            catch (SocketException)
            {
            }
            Disconnect();
            return false;
        }

        public void Disconnect()
        {
            _socket?.Close();
            _socket = null;
        }

        public Modbus Modbus()
        {
            return _modbus;
        }

        internal byte[] Transact(byte[] pdu)
        {
            var frame = new byte[7 + pdu.Length];
            _transaction++;
            frame[0] = (byte)(_transaction >> 8);
            frame[1] = (byte)_transaction;
            frame[4] = (byte)((pdu.Length + 1) >> 8);
            frame[5] = (byte)(pdu.Length + 1);
            frame[6] = 1;
            Array.Copy(pdu, 0, frame, 7, pdu.Length);
            _socket.Send(frame);

            var header = Receive(7);
            return Receive(((header[4] << 8) | header[5]) - 1);
        }

        private byte[] Receive(int count)
        {
            var data = new byte[count];
            for (int read = 0; read < count;)
            {
                int n = _socket.Receive(data, read, count - read, SocketFlags.None);
                if (n == 0)
                    throw new SocketException((int)SocketError.ConnectionReset);
                read += n;
            }
            return data;
        }
    }

    public class Modbus
    {
        private readonly AdamSocket _socket;

        internal Modbus(AdamSocket socket)
        {
            _socket = socket;
        }

        public bool ReadCoilStatus(int startAddress, int totalPoint, out bool[] data)
        {
            data = null;
            var answer = _socket.Transact(Request(0x01, startAddress, totalPoint));
            if (answer[0] != 0x01)
                return false;
            data = new bool[totalPoint];
            for (int i = 0; i < totalPoint; i++)
                data[i] = (answer[2 + i / 8] & (1 << (i % 8))) != 0;
            return true;
        }

        public bool ForceSingleCoil(int coilAddress, bool data)
        {
            return _socket.Transact(Request(0x05, coilAddress, data ? 0xFF00 : 0x0000))[0] == 0x05;
        }

        private static byte[] Request(byte function, int coil, int value)
        {
            int address = coil - 1;
            return new[] { function, (byte)(address >> 8), (byte)address, (byte)(value >> 8), (byte)value };
        }
    }
}
