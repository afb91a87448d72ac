// Stand-in for the L250 interlock hardware behind the FTDI USB link: a handset (with a relay and a camera when
// asked for) speaking the packet protocol of L250_DLL, over TCP on 127.0.0.1 (stubs/FTD2XX_NET dials it).
// Usage: DeviceSimulator [--port 9250] [--serial 250123] [--vehicle 0] [--fw 1115] [--relay] [--camera] [--mmu] [--brac 0.080]
// --vehicle: the vehicle the handset is installed on (its options' vehicle id).
// --mmu: an MMU (PAMv3 controller base and its sampler board, firmware 1005) in place of the handset.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using L250_DLL;

namespace DeviceSimulator
{
    public class Simulator
    {
        readonly TcpListener m_listener;
        readonly List<SimUnit> m_units = new List<SimUnit>();
        readonly object m_sendLock = new object();
        NetworkStream m_stream;
        Thread m_accept;
        volatile bool m_stop;

        public SimHandset Handset { get; private set; }
        public int Port { get { return ((IPEndPoint)m_listener.LocalEndpoint).Port; } }

        const ushort PAMV3_FIRMWARE = 1005;

        public Simulator(int port, uint serial, ushort firmware, bool relay, bool camera, float brac, bool mmu = false, ulong vehicle = 0)
        {
            m_listener = new TcpListener(IPAddress.Loopback, port);
            Handset = new SimHandset(this, serial, mmu ? PAMV3_FIRMWARE : firmware, brac, mmu, vehicle);
            m_units.Add(Handset);
            if (mmu)
                m_units.Add(new SimUnit(this, Protocol.DeviceType.PRO_MMU_BASE_DEVICE, serial + 3, PAMV3_FIRMWARE) { OptionsPeer = Handset });
            if (relay)
                m_units.Add(new SimUnit(this, Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, serial + 1, firmware));
            if (camera)
                m_units.Add(new SimUnit(this, Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, serial + 2, firmware) { PhotoStore = Handset });
        }

        public static void Main(string[] args)
        {
            int port = 9250;
            uint serial = 250123;
            ulong vehicle = 0;
            ushort fw = 1115;
            float brac = 0.080f;
            bool relay = false, camera = false, mmu = false;
            for (int i = 0; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--port": port = int.Parse(args[++i]); break;
                    case "--serial": serial = uint.Parse(args[++i]); break;
                    case "--vehicle": vehicle = ulong.Parse(args[++i]); break;
                    case "--fw": fw = ushort.Parse(args[++i]); break;
                    case "--brac": brac = float.Parse(args[++i], System.Globalization.CultureInfo.InvariantCulture); break;
                    case "--relay": relay = true; break;
                    case "--camera": camera = true; break;
                    case "--mmu": mmu = true; break;
                }
            }
            Simulator sim = new Simulator(port, serial, fw, relay, camera, brac, mmu, vehicle);
            sim.Start();
            Console.WriteLine("Device simulator: " + (mmu ? "MMU base " + (serial + 3) + ", sampler " : "handset ") + serial + " on 127.0.0.1:" + sim.Port);
            Thread.Sleep(Timeout.Infinite);
        }

        public void Start()
        {
            m_listener.Start();
            m_accept = new Thread(AcceptLoop) { IsBackground = true, Name = "Simulator" };
            m_accept.Start();
        }

        public void Stop()
        {
            m_stop = true;
            m_listener.Stop();
            m_stream?.Close();
        }

        /// <summary>One link at a time, as on the USB port; the units keep their state between links.</summary>
        void AcceptLoop()
        {
            while (!m_stop)
            {
                try
                {
                    using (TcpClient client = m_listener.AcceptTcpClient())
                    {
                        client.NoDelay = true;
                        m_stream = client.GetStream();
                        FrameDecoder decoder = new FrameDecoder();
                        byte[] buf = new byte[4096];
                        int n;
                        while ((n = m_stream.Read(buf, 0, buf.Length)) > 0)
                            foreach (Protocol.GenericPkt pkt in decoder.Feed(buf, n))
                                foreach (SimUnit unit in m_units)
                                    if (unit.Accepts(pkt.pktPreamble.destDevice))
                                        unit.Handle(pkt);
                    }
                }
                catch (Exception) { }
                m_stream = null;
            }
        }

        internal void Send(Protocol.GenericPkt pkt)
        {
            byte[] frame = L250.BuildFrame(pkt);
            lock (m_sendLock)
            {
                try { m_stream?.Write(frame, 0, frame.Length); }
                catch (Exception) { }
            }
        }
    }

    /// <summary>The device side of the frame format: STX, 13 C6, header, block, 16-bit sum of bytes 1..20+n, ETX.</summary>
    public class FrameDecoder
    {
        readonly List<byte> m_buf = new List<byte>();

        public List<Protocol.GenericPkt> Feed(byte[] data, int count)
        {
            for (int i = 0; i < count; i++)
                m_buf.Add(data[i]);
            List<Protocol.GenericPkt> packets = new List<Protocol.GenericPkt>();
            while (true)
            {
                int start = m_buf.IndexOf(Protocol.STX);
                if (start < 0) { m_buf.Clear(); break; }
                if (start > 0) m_buf.RemoveRange(0, start);
                if (m_buf.Count >= 3 && (m_buf[1] != Protocol.MAGIC_NUM_13 || m_buf[2] != Protocol.MAGIC_NUM_C6)) { m_buf.RemoveAt(0); continue; }
                if (m_buf.Count < 21) break;
                int len = m_buf[19] | (m_buf[20] << 8);
                if (len > Protocol.LARGEST_BLOCK_SIZE) { m_buf.RemoveAt(0); continue; }
                if (m_buf.Count < 24 + len) break;
                ushort sum = 0;
                for (int i = 1; i < 21 + len; i++)
                    sum += m_buf[i];
                if (sum != (m_buf[21 + len] | (m_buf[22 + len] << 8)) || m_buf[23 + len] != Protocol.ETX) { m_buf.RemoveAt(0); continue; }
                byte[] f = m_buf.GetRange(0, 24 + len).ToArray();
                m_buf.RemoveRange(0, 24 + len);
                Protocol.GenericPkt pkt = new Protocol.GenericPkt();
                Protocol.PacketPreamble p = pkt.pktPreamble;
                p.stx = f[0];
                p.magicNumber = BitConverter.ToUInt16(f, 1);
                p.pktType = (Protocol.PacketType)f[3];
                p.sourceDevice = (Protocol.DeviceType)f[4];
                p.sourceSerial = BitConverter.ToUInt32(f, 5);
                p.destDevice = (Protocol.DeviceType)f[9];
                p.destSerial = BitConverter.ToUInt32(f, 10);
                p.pktNumber = f[14];
                p.fwVersion = BitConverter.ToUInt16(f, 15);
                p.expectMorePackets = BitConverter.ToUInt16(f, 17);
                p.blockLength = (ushort)len;
                Array.Copy(f, 21, pkt.block, 0, len);
                packets.Add(pkt);
            }
            return packets;
        }
    }
}
