// Stand-in for FTDI's FTD2XX_NET.dll (class FTDI, the D2XX USB driver wrapper). Only the members L250_DLL calls.
// The one "adapter" is a TCP link to stubs/DeviceSimulator at the address of the setting DeviceSimulator
// (appSettings key, or environment variable DEVICE_SIMULATOR), "host:port", default 127.0.0.1:9250.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Net.Sockets;
using System.Threading;

namespace FTD2XX_NET
{
    public class FTDI
    {
        public enum FT_STATUS { FT_OK = 0, FT_DEVICE_NOT_FOUND = 2, FT_DEVICE_NOT_OPENED, FT_IO_ERROR, FT_OTHER_ERROR = 18 }
        public class FT_EVENTS { public const uint FT_EVENT_RXCHAR = 1, FT_EVENT_LINE_STATUS = 4; }
        public class FT_PURGE { public const byte FT_PURGE_RX = 1, FT_PURGE_TX = 2; }
        public class FT_LINE_STATUS { public const byte OVERRUN_ERROR = 0x02, PARITY_ERROR = 0x04, FRAMING_ERROR = 0x08, BREAK_INTERRUPT = 0x10; }

        public class FT_DEVICE_INFO_NODE
        {
            public uint ID;
            public string SerialNumber;
            public string Description;
        }

        const uint FT2232D_ID = 0x04036010;

        TcpClient m_client;
        NetworkStream m_stream;
        readonly Queue<byte> m_rx = new Queue<byte>();
        EventWaitHandle m_notify;
        Thread m_reader;

        /// <summary>host:port of the simulated adapter.</summary>
        public static string Address
        {
            get
            {
                string a = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
                if (string.IsNullOrEmpty(a)) a = ConfigurationManager.AppSettings["DeviceSimulator"];
                return string.IsNullOrEmpty(a) ? "127.0.0.1:9250" : a;
            }
        }

        static TcpClient Dial()
        {
            string[] hp = Address.Split(':');
            var c = new TcpClient();
            try
            {
                if (c.ConnectAsync(hp[0], int.Parse(hp[1])).Wait(1000) && c.Connected) { c.NoDelay = true; return c; }
            }
            catch (Exception) { }
            c.Close();
            return null;
        }

        public FT_STATUS GetNumberOfDevices(ref uint devcount)
        {
            if (m_client != null) { devcount = 1; return FT_STATUS.FT_OK; }
            TcpClient probe = Dial();
            devcount = probe == null ? 0u : 1u;
            probe?.Close();
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS GetDeviceList(FT_DEVICE_INFO_NODE[] devicelist)
        {
            if (devicelist.Length < 1) return FT_STATUS.FT_OTHER_ERROR;
            devicelist[0] = new FT_DEVICE_INFO_NODE { ID = FT2232D_ID, SerialNumber = Address, Description = "Simulator A" };
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS OpenBySerialNumber(string serialnumber)
        {
            if (m_client != null) return FT_STATUS.FT_OTHER_ERROR;
            if (serialnumber != Address) return FT_STATUS.FT_DEVICE_NOT_FOUND;
            m_client = Dial();
            if (m_client == null) return FT_STATUS.FT_DEVICE_NOT_OPENED;
            m_stream = m_client.GetStream();
            m_reader = new Thread(ReadLoop) { IsBackground = true };
            m_reader.Start(m_stream);
            return FT_STATUS.FT_OK;
        }

        void ReadLoop(object s)
        {
            var stream = (NetworkStream)s;
            byte[] buf = new byte[4096];
            try
            {
                int n;
                while ((n = stream.Read(buf, 0, buf.Length)) > 0)
                {
                    lock (m_rx) for (int i = 0; i < n; i++) m_rx.Enqueue(buf[i]);
                    m_notify?.Set();
                }
            }
            catch (Exception) { }
        }

        public FT_STATUS Close()
        {
            if (m_client == null) return FT_STATUS.FT_OK;
            m_client.Close();
            m_client = null;
            m_stream = null;
            lock (m_rx) m_rx.Clear();
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS GetCOMPort(out string ComPortName)
        {
            ComPortName = m_client == null ? "" : "TCP:" + Address;
            return m_client == null ? FT_STATUS.FT_DEVICE_NOT_OPENED : FT_STATUS.FT_OK;
        }

        FT_STATUS Opened() { return m_client == null ? FT_STATUS.FT_DEVICE_NOT_OPENED : FT_STATUS.FT_OK; }

        public FT_STATUS Purge(uint purgemask)
        {
            if ((purgemask & FT_PURGE.FT_PURGE_RX) != 0) lock (m_rx) m_rx.Clear();
            return Opened();
        }

        /// <summary>
        /// Baud rate, data format, latency and the in-task calls have no effect in this stub: each
        /// only reports whether the link is open, where the D2XX driver configures or pauses the
        /// chip.
        /// </summary>
        public FT_STATUS SetBaudRate(uint BaudRate) { return Opened(); }
        public FT_STATUS SetDataCharacteristics(byte DataBits, byte StopBits, byte Parity) { return Opened(); }
        public FT_STATUS SetLatency(byte Latency) { return Opened(); }
        public FT_STATUS StopInTask() { return Opened(); }
        public FT_STATUS RestartInTask() { return Opened(); }

        public FT_STATUS GetLineStatus(ref byte LineStatus)
        {
            // Line status is always 0 here, so overrun, parity, framing and break are never
            // reported, unlike the driver, which reads them from the chip.
            LineStatus = 0;
            return Opened();
        }

        public FT_STATUS SetEventNotification(uint eventmask, EventWaitHandle eventhandle)
        {
            // The event mask is ignored: the handle is set whenever data arrives and never for a
            // line status change.
            m_notify = eventhandle;
            return Opened();
        }

        public FT_STATUS GetEventType(ref uint EventType)
        {
            lock (m_rx) EventType = m_rx.Count > 0 ? FT_EVENTS.FT_EVENT_RXCHAR : 0u;
            return Opened();
        }

        public FT_STATUS GetRxBytesAvailable(ref uint RxQueue)
        {
            lock (m_rx) RxQueue = (uint)m_rx.Count;
            return Opened();
        }

        /// <summary>
        /// Returns at once with only the bytes already queued, possibly none, where the D2XX read
        /// waits for the requested count until its read timeout.
        /// </summary>
        public FT_STATUS Read(byte[] dataBuffer, uint numBytesToRead, ref uint numBytesRead)
        {
            lock (m_rx)
            {
                numBytesRead = 0;
                while (numBytesRead < numBytesToRead && m_rx.Count > 0)
                    dataBuffer[numBytesRead++] = m_rx.Dequeue();
            }
            return Opened();
        }

        public FT_STATUS Write(byte[] dataBuffer, int numBytesToWrite, ref uint numBytesWritten)
        {
            numBytesWritten = 0;
            if (m_stream == null) return FT_STATUS.FT_DEVICE_NOT_OPENED;
            try { m_stream.Write(dataBuffer, 0, numBytesToWrite); }
            catch (Exception) { return FT_STATUS.FT_IO_ERROR; }
            numBytesWritten = (uint)numBytesToWrite;
            return FT_STATUS.FT_OK;
        }
    }
}
