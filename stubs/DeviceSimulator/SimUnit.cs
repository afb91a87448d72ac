// Stand-in for the L250 units (handset, relay, camera) behind the FTDI link: see Simulator.cs.
using System;
using System.Collections.Generic;
using System.Threading;
using L250_DLL;

namespace DeviceSimulator
{
    /// <summary>
    /// A unit on the bus: answers SLAVE_SPEAK with its status, acks commands (firmware 1070 and later),
    /// answers read commands with the stored block of that type and stores every block written to it. The MMU
    /// base (PAMv3 controller) passes the options written to it on to its sampler board (OptionsPeer).
    /// </summary>
    public class SimUnit
    {
        protected const int STATUS_LENGTH = 600;
        const byte RELAY_LAYOUT = 7;
        // Where the project's RelayStatus parser reads the starter, horn and light outputs and the battery voltages.
        static readonly int OffStarter = ProbeRelay(r => (int)r.starterRelayState), OffHorn = ProbeRelay(r => (int)r.hornRelayState), OffLight = ProbeRelay(r => (int)r.lightRelayState);
        static readonly int OffCarBattery = ProbeRelay(r => r.carBatteryVoltage), OffLithBattery = ProbeRelay(r => r.lithBatteryVoltage);
        protected readonly Simulator Sim;
        protected readonly object Sync = new object();
        protected readonly Dictionary<Protocol.PacketType, byte[]> Blocks = new Dictionary<Protocol.PacketType, byte[]>();
        protected readonly Dictionary<Protocol.Commands, Protocol.PacketType> Reads = new Dictionary<Protocol.Commands, Protocol.PacketType>();
        protected Protocol.DeviceType Type;
        /// <summary>The unit's serial; a factory block written to it sets it.</summary>
        protected uint Serial;
        protected ushort Firmware;
        protected Protocol.PacketType StatusType;
        TimeSpan m_clockOffset = TimeSpan.Zero;
        public DateTime Clock { get { return DateTime.Now + m_clockOffset; } }
        /// <summary>The unit that gets a copy of the MMU options written here (the base's sampler board).</summary>
        public SimUnit OptionsPeer;
        /// <summary>The unit that keeps the photos this camera takes (the handset; an MMU base keeps its own).</summary>
        public SimUnit PhotoStore;
        /// <summary>Photos held for download: JPEG bytes, then the trailer (name 21, event 16, GPS 32, local time 6).</summary>
        public readonly List<byte[]> Photos = new List<byte[]>();
        readonly Queue<byte[]> m_photoPackets = new Queue<byte[]>();
        bool m_photoDownload;
        /// <summary>Wave files taken by name.</summary>
        public readonly Dictionary<string, byte[]> WaveFiles = new Dictionary<string, byte[]>();

        public SimUnit(Simulator sim, Protocol.DeviceType type, uint serial, ushort firmware)
        {
            Sim = sim;
            Type = type;
            Serial = serial;
            Firmware = firmware;
            if (type == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE)
            {
                StatusType = Protocol.PacketType.PRO_PKT_TYPE_RELAY_STATUS;
                Reads[Protocol.Commands.PRO_REL_CMD_READ_RELAY_STATUS_PKT] = StatusType;
                Reads[Protocol.Commands.PRO_REL_CMD_READ_DATES_PKT] = Protocol.PacketType.PRO_PKT_TYPE_DATES;
                Blocks[StatusType] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_RELAY_STATUS, RELAY_LAYOUT, STATUS_LENGTH);
                // A parked vehicle's battery and a fresh backup cell; the engine is off.
                BitConverter.GetBytes(12.6f).CopyTo(Blocks[StatusType], OffCarBattery);
                BitConverter.GetBytes(3.0f).CopyTo(Blocks[StatusType], OffLithBattery);
            }
            else if (type == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
            {
                StatusType = Protocol.PacketType.PRO_PKT_TYPE_CAMERA_250_STATUS;
                Reads[Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT] = StatusType;
                Blocks[StatusType] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_CAMERA_STATUS, 0, STATUS_LENGTH);
                Protocol.CameraOptions cam = new Protocol.CameraOptions();
                cam.preamble.layout = 11;
                cam.preamble.length = 321;
                Blocks[Protocol.PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS] = Fit(cam.ToByteArray(), 321);
                Reads[Protocol.Commands.PRO_CAM_CMD_READ_OPTIONS_PKT] = Protocol.PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS;
            }
            else if (type == Protocol.DeviceType.PRO_MMU_BASE_DEVICE)
            {
                StatusType = Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS;
                Reads[Protocol.Commands.PRO_HMB_CMD_READ_STATUS_PKT] = StatusType;
                Reads[Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT] = StatusType;
                Reads[Protocol.Commands.PRO_HMB_CMD_READ_DATES_PKT] = Protocol.PacketType.PRO_PKT_TYPE_DATES;
                Reads[Protocol.Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT] = Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS;
                Reads[Protocol.Commands.PRO_CMD_READ_SOFTWARE_FLEX_FIELD] = Protocol.PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD;
                Blocks[StatusType] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_CELL_APP_STATUS, 0, STATUS_LENGTH);
                Blocks[Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS] = PamV3OptionsBlock(firmware);
                Blocks[Protocol.PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD] = new Protocol.FlexField { lastPacket = 1 }.ToByteArray();
                PhotoStore = this;
            }
            Protocol.Factory factory = new Protocol.Factory();
            factory.serialNumber = serial;
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_FACTORY] = factory.ToByteArray();
            Reads[type == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE ? Protocol.Commands.PRO_REL_CMD_READ_FACTORY_PKT
                : type == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE ? Protocol.Commands.PRO_CAM_CMD_READ_FACTORY_PKT
                : Protocol.Commands.PRO_CMD_READ_FACTORY_PKT] = Protocol.PacketType.PRO_PKT_TYPE_FACTORY;
            Protocol.Dates dates = new Protocol.Dates();
            dates.preamble.layout = 4;
            dates.preamble.length = 26;
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_DATES] = Fit(dates.ToByteArray(), 26);
        }

        protected static byte[] Preamble(Protocol.MagicNumber magic, byte layout, int length)
        {
            byte[] block = new byte[length];
            Protocol.BlockPreamble p = new Protocol.BlockPreamble { magicNumber = magic, layout = layout, length = (ushort)length };
            Array.Copy(p.ToByteArray(), block, 7);
            return block;
        }

        static int ProbeRelay(Func<Protocol.RelayStatus, double> field)
        {
            for (int i = 7; i < STATUS_LENGTH; i++)
            {
                Protocol.GenericPkt pkt = new Protocol.GenericPkt();
                pkt.block[4] = RELAY_LAYOUT;
                pkt.block[i] = 1;
                Protocol.RelayStatus r = new Protocol.RelayStatus();
                r.ParseBlock(ref pkt);
                if (field(r) != 0)
                    return i;
            }
            throw new InvalidOperationException("field not found");
        }

        /// <summary>Empty PAMv3 options in the layout and length the PC uses for this firmware.</summary>
        protected static byte[] PamV3OptionsBlock(ushort firmware)
        {
            int trim = firmware / 10;
            Protocol.PamV3Options pam = new Protocol.PamV3Options();
            pam.preamble.layout = (byte)(trim == 107 || trim == 108 ? 7 : (trim >= 109 && trim <= 111) || trim == 1118 || trim == 1119 ? 8 : 1);
            pam.preamble.length = (ushort)(pam.preamble.layout == 7 ? 607 : pam.preamble.layout == 8 ? 639 : 839);
            return Fit(pam.ToByteArray(), pam.preamble.length);
        }

        protected static byte[] Fit(byte[] bytes, int length)
        {
            Array.Resize(ref bytes, length);
            return bytes;
        }

        public virtual bool Accepts(Protocol.DeviceType dest)
        {
            return dest == Type || dest == Protocol.DeviceType.PRO_BROADCAST_DEVICE;
        }

        public void Handle(Protocol.GenericPkt pkt)
        {
            lock (Sync)
            {
                if (pkt.pktPreamble.pktType == Protocol.PacketType.PRO_PKT_TYPE_SLAVE_SPEAK)
                {
                    SendStatus();
                }
                else if (pkt.pktPreamble.pktType == Protocol.PacketType.PRO_PKT_TYPE_COMMAND)
                {
                    Protocol.CommandPacket cp = new Protocol.CommandPacket();
                    cp.ParseBlock(ref pkt);
                    // Acks of the PC's own (a block's ack-last-packet) are not acked back.
                    if ((Firmware >= 1070 || AcksAlways) && cp.command != Protocol.Commands.PRO_CMD_HS_ACK_LAST_PACKET && cp.command != Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET)
                        Ack(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, (uint)cp.command, 0);
                    OnCommand(cp);
                }
                else
                {
                    OnData(pkt);
                }
            }
        }

        /// <summary>PAMv3 units ack every command whatever their firmware.</summary>
        bool AcksAlways
        {
            get
            {
                return Type == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE || Type == Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE
                    || Type == Protocol.DeviceType.PRO_MMU_BASE_DEVICE || Type == Protocol.DeviceType.PRO_MMU_BOOTLOADER_DEVICE;
            }
        }

        protected virtual void SendStatus()
        {
            Reply(StatusType, Blocks[StatusType]);
        }

        protected virtual void OnCommand(Protocol.CommandPacket cp)
        {
            Protocol.PacketType type;
            if (cp.command == Protocol.Commands.PRO_CAM_CMD_ACQUIRE_IMAGE && PhotoStore != null)
                PhotoStore.TakePhoto(Sim.Handset.EventLog);
            else if (cp.command == Protocol.Commands.PRO_CMD_HS_DOWNLOAD_IMAGES)
                StartPhotoDownload((int)cp.detail1, (int)cp.detail2);
            else if ((cp.command == Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET || cp.command == Protocol.Commands.PRO_CMD_HS_ACK_LAST_PACKET) && SendNextPhotoPacket()) { }
            else if (cp.command == Protocol.Commands.PRO_CMD_STOP_SENDING_EVENT_DATA)
                m_photoDownload = false;
            else if (Reads.TryGetValue(cp.command, out type))
                Reply(type, type == StatusType ? StatusBlock() : ReadBlock(type));
            else if (Type == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE)
                SetOutput(cp.command);
        }

        /// <summary>A picture of the unit's clock, tagged with the newest event of the log as the unit stores it.</summary>
        void TakePhoto(List<Protocol.Event> log)
        {
            byte[] jpeg;
            using (System.Drawing.Bitmap b = new System.Drawing.Bitmap(160, 120))
            using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
            {
                using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(b))
                    g.DrawString(Serial + " " + Clock.ToString("yyyy-MM-dd HH:mm:ss"), System.Drawing.SystemFonts.DefaultFont, System.Drawing.Brushes.White, 4, 50);
                b.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);
                jpeg = ms.ToArray();
            }
            List<byte> photo = new List<byte>(jpeg);
            photo.AddRange(Fit(System.Text.Encoding.UTF8.GetBytes("IMG" + (Photos.Count + 1).ToString("D4") + ".jpg"), 21));
            photo.AddRange(Fit((log.Count > 0 ? log[log.Count - 1] : new Protocol.Event()).ToByteArray(), 16));
            photo.AddRange(Fit(new Protocol.GpsData().ToByteArray(), 32));
            photo.AddRange(new Protocol.DateTime250().FromSystemDateTime(Clock).ToByteArray());
            lock (Sync)
                Photos.Add(photo.ToArray());
        }

        /// <summary>Queues the photos from start (count 0 = all), 1024 bytes a packet, and sends the first.</summary>
        void StartPhotoDownload(int start, int count)
        {
            m_photoPackets.Clear();
            for (int i = start; i < Photos.Count && (count == 0 || i < start + count); i++)
            {
                int total = (Photos[i].Length + Protocol.ImageData.IMAGE_DATA_SIZE - 1) / Protocol.ImageData.IMAGE_DATA_SIZE;
                for (int n = 0; n < total; n++)
                {
                    int at = n * Protocol.ImageData.IMAGE_DATA_SIZE, len = Math.Min(Protocol.ImageData.IMAGE_DATA_SIZE, Photos[i].Length - at);
                    byte[] block = new byte[6 + Protocol.ImageData.IMAGE_DATA_SIZE];
                    ushort sum = 0;
                    for (int k = 0; k < len; k++)
                        sum += Photos[i][at + k];
                    block[0] = (byte)n;
                    block[1] = (byte)total;
                    BitConverter.GetBytes((ushort)len).CopyTo(block, 2);
                    BitConverter.GetBytes(sum).CopyTo(block, 4);
                    Array.Copy(Photos[i], at, block, 6, len);
                    m_photoPackets.Enqueue(block);
                }
            }
            m_photoDownload = true;
            SendNextPhotoPacket();
        }

        /// <summary>The next photo packet, or the end marker (no packets) after the last; false when no download runs.</summary>
        bool SendNextPhotoPacket()
        {
            if (!m_photoDownload)
                return false;
            m_photoDownload = m_photoPackets.Count > 0;
            Reply(Protocol.PacketType.PRO_PKT_TYPE_DOWNLOAD_IMAGES, m_photoDownload ? m_photoPackets.Dequeue() : new byte[6]);
            return true;
        }

        /// <summary>The relay's starter, horn and light outputs follow its close / open commands (1 = closed).</summary>
        void SetOutput(Protocol.Commands command)
        {
            switch (command)
            {
                case Protocol.Commands.PRO_REL_CMD_CLOSE_STARTER_RELAY: Blocks[StatusType][OffStarter] = 1; break;
                case Protocol.Commands.PRO_REL_CMD_OPEN_STARTER_RELAY: Blocks[StatusType][OffStarter] = 0; break;
                case Protocol.Commands.PRO_REL_CMD_CLOSE_HORN_RELAY: Blocks[StatusType][OffHorn] = 1; break;
                case Protocol.Commands.PRO_REL_CMD_OPEN_HORN_RELAY: Blocks[StatusType][OffHorn] = 0; break;
                case Protocol.Commands.PRO_REL_CMD_CLOSE_LIGHT_RELAY: Blocks[StatusType][OffLight] = 1; break;
                case Protocol.Commands.PRO_REL_CMD_OPEN_LIGHT_RELAY: Blocks[StatusType][OffLight] = 0; break;
            }
        }

        protected virtual byte[] StatusBlock()
        {
            return Blocks[StatusType];
        }

        /// <summary>Dates are read with the unit's clock running on from the last time set.</summary>
        protected virtual byte[] ReadBlock(Protocol.PacketType type)
        {
            if (type != Protocol.PacketType.PRO_PKT_TYPE_DATES)
                return Blocks[type];
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            Blocks[type].CopyTo(pkt.block, 0);
            Protocol.Dates dates = new Protocol.Dates();
            dates.ParseBlock(ref pkt);
            dates.currentDate = dates.currentDate.FromSystemDateTime(Clock);
            return Fit(dates.ToByteArray(), Blocks[type].Length);
        }

        /// <summary>A written block replaces the stored one of its type; wave files are collected packet by packet.</summary>
        protected virtual void OnData(Protocol.GenericPkt pkt)
        {
            Protocol.PacketType type = pkt.pktPreamble.pktType;
            if (type == Protocol.PacketType.PRO_PKT_TYPE_WAVE_TRANSFER)
            {
                Protocol.WaveFileData wave = new Protocol.WaveFileData();
                wave.ParseBlock(ref pkt);
                string name = System.Text.Encoding.ASCII.GetString(wave.fileName).TrimEnd('\0');
                byte[] file;
                WaveFiles.TryGetValue(name, out file);
                int at = wave.packetNumber == 0 || file == null ? 0 : file.Length;
                Array.Resize(ref file, at + wave.dataCount);
                Array.Copy(wave.waveData, 0, file, at, wave.dataCount);
                WaveFiles[name] = file;
                Ack(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, (uint)type, 0);
            }
            else if (Blocks.ContainsKey(type) && type != StatusType)
            {
                byte[] block = new byte[pkt.pktPreamble.blockLength];
                Array.Copy(pkt.block, block, block.Length);
                Blocks[type] = block;
                if (type == Protocol.PacketType.PRO_PKT_TYPE_FACTORY && block.Length >= 11)
                    Serial = BitConverter.ToUInt32(block, 7);
                OnStored(type, block);
                if (type == Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS && OptionsPeer != null)
                    lock (OptionsPeer.Sync)
                        OptionsPeer.Blocks[type] = block;
            }
        }

        /// <summary>Dates written set the unit's clock.</summary>
        protected virtual void OnStored(Protocol.PacketType type, byte[] block)
        {
            if (type != Protocol.PacketType.PRO_PKT_TYPE_DATES)
                return;
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            block.CopyTo(pkt.block, 0);
            Protocol.Dates dates = new Protocol.Dates();
            dates.ParseBlock(ref pkt);
            m_clockOffset = dates.currentDate.ToSystemDateTime() - DateTime.Now;
        }

        protected void Ack(Protocol.PacketType type, uint detail1, uint detail2)
        {
            Protocol.CommandPacket ack = new Protocol.CommandPacket();
            ack.command = Protocol.Commands.PRO_CMD_ACK_PC_COMMAND;
            ack.detail1 = detail1;
            ack.detail2 = detail2;
            // The PC arms its wait for the ack only once its write is done.
            Thread.Sleep(15);
            Reply(type, ack.ToByteArray());
        }

        protected void Reply(Protocol.PacketType type, byte[] block)
        {
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            Protocol.PacketPreamble p = pkt.pktPreamble;
            p.stx = Protocol.STX;
            p.magicNumber = 0xC613;
            p.pktType = type;
            p.sourceDevice = Type;
            p.sourceSerial = Serial;
            p.destDevice = Protocol.DeviceType.PRO_PC_DEVICE;
            p.destSerial = 789;
            p.fwVersion = Firmware;
            p.blockLength = (ushort)block.Length;
            pkt.block = block;
            Sim.Send(pkt);
        }
    }
}
