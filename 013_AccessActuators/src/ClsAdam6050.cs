/*
 * Talks to a digital I/O module over Modbus/TCP through the Advantech.Adam AdamSocket. Initialize
 * connects and saves the IP and port. ReadCoilStatus and the two force methods then use that
 * socket; after a failed or throwing attempt each one calls Shutdown and then Initialize with the
 * saved values before retrying, so Initialize must first run with real values. Failures never
 * reach the caller as exceptions: methods return false, and LastErrorMessage keeps the latest
 * exception text but not a plain false from the library.
 */
using System;
using Advantech.Adam;
using System.Net.Sockets;
using System.Threading;

namespace Access_Actuators
{
    public class ClsAdam6050 : IAccessActuators
    {
        /// <summary>
        /// Null before the first Initialize and after Shutdown; a Modbus call then throws
        /// NullReferenceException inside the try and counts as a failed attempt.
        /// </summary>
        AdamSocket adamModbus;
        private string m_szIP;

        private string lastErrorMessage = string.Empty;
        public string LastErrorMessage
        {
            get { return lastErrorMessage; }
            set { lastErrorMessage = value; }
        }

        private Int32 m_iPort = 502;

        // base addre value
        private int iDiStart = 1;
        /// <summary>
        /// Inputs start at coil 1 and outputs at coil 17 in the library's numbering;
        /// ForceSingleCoil writes iDoStart + index, so index 0 is coil 17 and index 5 is coil 22.
        /// </summary>
        private int iDoStart = 17;

        // count 
        private int m_iDiTotal = 12;
        /// <summary>
        /// 12 inputs and 6 outputs: ReadCoilStatus requests exactly these counts and joins them
        /// into an 18-entry array, inputs first.
        /// </summary>
        private int m_iDoTotal = 6;

        public ClsAdam6050()
		{
		}

        public bool Initialize(string ip, int port)
        {
            bool bResult = false;
            m_szIP = ip;
            m_iPort = port;
            try
            {
                adamModbus = new AdamSocket();
                adamModbus.AdamSeriesType = AdamType.Adam6000;
                adamModbus.SetTimeout(5000, 5000, 5000);
                bResult = adamModbus.Connect(m_szIP, ProtocolType.Tcp, m_iPort);
            }
            catch (Exception ex)
            {
                bResult = false;
                lastErrorMessage = ex.Message;
            }

            return bResult;
        }

        /// <summary>
        /// Reads both coil blocks, joins them and returns the negation of entry index, so a coil
        /// read as true gives status false. Indexes 0 to 11 are inputs and 12 to 17 are outputs;
        /// index 13 is the coil that ForceSingleCoil writes with index 1. An index outside 0 to 17
        /// throws inside the try and is handled as a failed read. At most two attempts are made,
        /// with a reconnect after each failure, including the last.
        /// </summary>
        public bool ReadCoilStatus(int index, out bool status)
        {
            bool result = false;
            status = false;
            bool[] statusDi, statusDo;
            bool[] g_statusAll = null;
            int retry = 0;
            bool done = false;
            while (done == false)
            {
                if (retry > 1)
                    break;
                try
                {
                    if (adamModbus.Modbus().ReadCoilStatus(iDiStart, m_iDiTotal, out statusDi) &&
                        adamModbus.Modbus().ReadCoilStatus(iDoStart, m_iDoTotal, out statusDo))
                    {
                        // copy temp into coil status
                        g_statusAll = new bool[m_iDiTotal + m_iDoTotal];
                        Array.Copy(statusDi, 0, g_statusAll, 0, m_iDiTotal);
                        Array.Copy(statusDo, 0, g_statusAll, m_iDiTotal, m_iDoTotal);
                        status = !g_statusAll[index];
                        result = true;
                    }
                    else
                    {
                        status = false;
                        result = false;
                    }
                }
                catch (Exception ex)
                {
                    status = false;
                    result = false;
                    lastErrorMessage = ex.Message;
                }

                if (result == false)
                {
                    Shutdown();
                    Initialize(m_szIP, m_iPort);
                    retry++;
                }
                else
                    done = true;    
            }
 
            return result;
        }

        // write to a coil diginal output
        public bool ForceSingleCoilPulsed(int index, bool state, int period)
        {
            // Writes state, blocks the calling thread for period milliseconds, then writes the
            // opposite value. A failed first write keeps result false even if the second succeeds,
            // so true means both writes of one attempt worked; each of up to three attempts
            // repeats the whole pulse after a reconnect.
            bool result = true;
            int addr = iDoStart + index;
            bool bState = (state) ? true : false;

            int retry = 0;
            bool bDone = false;
            while (bDone == false)
            {
                if (retry > 2)
                    break;

                try
                {
                    if (adamModbus.Modbus().ForceSingleCoil(addr, bState) == false)
                        result = false;
                    else
                        result = true;
                    // Sleep
                    Thread.Sleep(period);
                    // reset to the original state
                    if (adamModbus.Modbus().ForceSingleCoil(addr, !bState) == false)
                        result = false;
                }
                catch (Exception ex)
                {
                    result = false;
                    lastErrorMessage = ex.Message;
                }

                if (result == false)
                {
                    retry++;
                    Shutdown();
                    Initialize(m_szIP, m_iPort);
                }
                else
                {
                   bDone = true;
                }
            }
            

            return result;
        }

        /// <summary>
        /// One write at iDoStart + index (index 3 is coil 20), with up to three attempts and a
        /// reconnect after every failure.
        /// </summary>
        public bool ForceSingleCoil(int index, bool state)
        {
            bool result = true;
            int addr = iDoStart + index;
            bool bState = (state) ? true : false;
            int retry = 0;
            bool bDone = false;
            while (bDone == false)
            {
                if (retry > 2)
                    break;

                try
                {
                    if (adamModbus.Modbus().ForceSingleCoil(addr, bState) == false)
                        result = false;
                    else
                        result = true;
                }
                catch (Exception ex)
                {
                    result = false;
                    lastErrorMessage = ex.Message;
                }

                if (result == false)
                {
                    retry++;
                    Shutdown();
                    Initialize(m_szIP, m_iPort);
                }
                else
                {
                    bDone = true;
                }
            }
           
            return result;
        }

        /// <summary>
        /// If Disconnect throws, the message is saved and the field is left as it was, because the
        /// null assignment is skipped.
        /// </summary>
        public void Shutdown()
        {
            try
            {
                if (adamModbus != null)
                    adamModbus.Disconnect();

                adamModbus = null;
            }
            catch (Exception ex)
            {
                lastErrorMessage = ex.Message;
            }
        }
    }
}
