// Stand-in for the L250 handset behind the FTDI link: see Simulator.cs.
using System;
using System.Collections.Generic;
using System.Threading;
using L250_DLL;

namespace DeviceSimulator
{
    /// <summary>
    /// The handset: options, engineering, dates (a running clock), flex field, an event log that grows, a
    /// calibration/test run with its blow and analysis, and the bootloader that takes a firmware image. As the
    /// PAMv3 sampler board of an MMU it does the same, reporting its status in the sampler's layout.
    /// </summary>
    public class SimHandset : SimUnit
    {
        const byte STATUS_LAYOUT = 16;
        enum Phase { Idle, Warmup, WaitBlow, Blowing, Results }

        // Where the project's own HandsetStatus (PamV3SamplerStatus) / FcAnalysis parsers read each field in a block.
        readonly int OffState, OffBasic, OffTimer, OffCalFinished, OffTestFinished, OffLastEvent, OffNumEvents, OffGain, OffClock;
        static readonly int OffBracFloat = ProbeFc(f => f.bracFloat), OffBrac = ProbeFc(f => f.brac);
        readonly Protocol.DeviceType m_appType, m_bootType;

        readonly float m_brac;
        readonly List<Protocol.Event> m_log = new List<Protocol.Event>();
        readonly List<byte[]> m_flex = new List<byte[]>();
        readonly Timer m_timer;
        ushort m_appFirmware;
        int m_logNext = -1;
        Phase m_phase = Phase.Idle;
        DateTime m_phaseEnd;
        Protocol.Commands m_test;
        List<byte> m_image;
        uint m_imageSum;

        /// <summary>The last firmware image taken and its byte sum.</summary>
        public byte[] FirmwareImage { get; private set; }
        public uint FirmwareChecksum { get; private set; }

        public SimHandset(Simulator sim, uint serial, ushort firmware, float brac, bool sampler = false, ulong vehicle = 0)
            : base(sim, sampler ? Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE : Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, serial, firmware)
        {
            m_brac = brac;
            m_appFirmware = firmware;
            m_appType = Type;
            m_bootType = sampler ? Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE : Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE;
            Func<Protocol.HandsetStatus> parser = sampler ? (Func<Protocol.HandsetStatus>)(() => new Protocol.PamV3SamplerStatus()) : () => new Protocol.HandsetStatus();
            OffState = Probe(parser, s => (int)s.state); OffBasic = Probe(parser, s => (int)s.basicState); OffTimer = Probe(parser, s => s.acsmTimer);
            OffCalFinished = Probe(parser, s => s.calFinished ? 1 : 0); OffTestFinished = Probe(parser, s => s.testFinished ? 1 : 0);
            OffLastEvent = Probe(parser, s => (int)s.lastEventLogged); OffNumEvents = Probe(parser, s => s.numEvents);
            OffGain = Probe(parser, s => s.fcGainSetting); OffClock = Probe(parser, s => s.currentDateTime.year);
            // The sampler answers both status reads with the MMU status packet, which the PC parses in the sampler's layout.
            StatusType = sampler ? Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS : Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS;
            if (sampler)
                Reads[Protocol.Commands.PRO_HMB_CMD_READ_STATUS_PKT] = StatusType;
            Blocks[StatusType] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_HANDSET_STATUS, STATUS_LAYOUT, STATUS_LENGTH);
            SetState(Protocol.HandsetStatus.HandsetState.RUN, Protocol.HandsetStatus.HandsetBasicState.IDLE);
            if (!sampler)
            {
                // A handset on a 12.6 V vehicle supply with a fresh backup cell.
                Put(ProbeBlock(pkt => { Protocol.HandsetStatus st = new Protocol.HandsetStatus(); st.ParseBlock(ref pkt); return st.voltageIn; }), BitConverter.GetBytes(12.6f));
                Put(ProbeBlock(pkt => { Protocol.HandsetStatus st = new Protocol.HandsetStatus(); st.ParseBlock(ref pkt); return st.lithBattVoltage; }), BitConverter.GetBytes(3.0f));
            }
            Reads[Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT] = StatusType;
            Reads[Protocol.Commands.PRO_CMD_READ_DATES_PKT] = Protocol.PacketType.PRO_PKT_TYPE_DATES;
            Reads[Protocol.Commands.PRO_CMD_READ_HANDSET_OPTIONS_PKT] = Protocol.PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS;
            Reads[Protocol.Commands.PRO_CMD_READ_HANDSET_ENGINEERING_PKT] = Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING;
            Reads[Protocol.Commands.PRO_CAM_CMD_READ_OPTIONS_PKT] = Protocol.PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS;
            Reads[Protocol.Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT] = Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS;
            Reads[Protocol.Commands.PRO_CMD_READ_BLOW_PKT] = Protocol.PacketType.PRO_PKT_TYPE_BLOW;
            Reads[Protocol.Commands.PRO_CMD_READ_FC_ANALYSIS_PACKET] = Protocol.PacketType.PRO_PKT_TYPE_FC_ANALYSIS;
            Reads[Protocol.Commands.PRO_CMD_READ_CALIBRATION_PKT] = Protocol.PacketType.PRO_PKT_TYPE_HANDSET_CALIBRATION;
            Reads[Protocol.Commands.PRO_CMD_READ_SERVICE_PROVIDER_PKT] = Protocol.PacketType.PRO_PKT_TYPE_SERVICE_PROVIDER;
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_SERVICE_PROVIDER] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_SERVICE_PROVIDER, 0, 363);
            SeedOptions(vehicle);
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_BLOW] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_BLOW_BLOCK, 0, 100);
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_FC_ANALYSIS] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_ANALYSIS_METHOD, 0, 100);
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_HANDSET_CALIBRATION] = Preamble(Protocol.MagicNumber.PRO_MAGIC_NUMBER_CALIBRATION, 0, 300);
            // The unit arrives with a few days of use in its log.
            DateTime start = DateTime.Now.AddDays(-3);
            for (int i = 0; i < 24; i++)
                AddEvent(start.AddHours(3 * i), i % 4 == 0 ? Protocol.Events.EVENT_HS_BAC_WARN : Protocol.Events.EVENT_HS_BAC_PASS, (ushort)(i % 4 == 0 ? 250 : 0));
            m_timer = new Timer(Tick, null, 200, 200);
        }

        static int Probe(Func<Protocol.HandsetStatus> parser, Func<Protocol.HandsetStatus, long> field)
        {
            return ProbeBlock(pkt => { Protocol.HandsetStatus s = parser(); s.ParseBlock(ref pkt); return field(s); });
        }

        static int ProbeFc(Func<Protocol.FcAnalysis, double> field)
        {
            return ProbeBlock(pkt => { Protocol.FcAnalysis f = new Protocol.FcAnalysis(); f.ParseBlock(ref pkt); return field(f); });
        }

        /// <summary>The first offset at which a set byte changes the field.</summary>
        static int ProbeBlock(Func<Protocol.GenericPkt, double> read)
        {
            for (int i = 7; i < STATUS_LENGTH; i++)
            {
                Protocol.GenericPkt pkt = new Protocol.GenericPkt();
                pkt.block[4] = STATUS_LAYOUT;
                pkt.block[i] = 1;
                if (read(pkt) != 0)
                    return i;
            }
            throw new InvalidOperationException("field not found");
        }

        /// <summary>Blank options (as a zap leaves them) but for the vehicle the handset is installed on.</summary>
        void SeedOptions(ulong vehicle = 0)
        {
            int trim = m_appFirmware / 10;
            Protocol.HandsetOptions hs = new Protocol.HandsetOptions();
            hs.preamble.layout = (byte)(trim >= 1118 ? 22 : trim == 111 ? 21 : trim >= 109 ? 20 : trim == 108 ? 19 : 18);
            hs.preamble.length = (ushort)(trim >= 1118 ? 823 : trim == 111 ? 791 : trim >= 109 ? 709 : trim == 108 ? 673 : 655);
            hs.vehicleId = vehicle;
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS] = Fit(hs.ToByteArray(), hs.preamble.length);
            Protocol.Engineering eng = new Protocol.Engineering();
            if (trim >= 107 && trim <= 109)
            {
                eng.preamble.layout = (byte)(trim == 109 ? 9 : 8);
                eng.preamble.length = (ushort)(trim == 109 ? 188 : 112);
            }
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING] = Fit(eng.ToByteArray(), eng.preamble.length);
            Protocol.CameraOptions cam = new Protocol.CameraOptions();
            cam.preamble.layout = (byte)(trim <= 108 ? 10 : 11);
            cam.preamble.length = (ushort)(trim <= 108 ? 289 : 321);
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS] = Fit(cam.ToByteArray(), cam.preamble.length);
            Protocol.MmuOptions mmu = new Protocol.MmuOptions();
            Blocks[Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS] = m_appType == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE ? PamV3OptionsBlock(m_appFirmware) : mmu.ToByteArray();
        }

        public override bool Accepts(Protocol.DeviceType dest)
        {
            return base.Accepts(dest) || dest == m_appType || dest == m_bootType;
        }

        bool InBootloader { get { return Type == m_bootType; } }

        public List<Protocol.Event> EventLog { get { lock (Sync) return new List<Protocol.Event>(m_log); } }

        void AddEvent(DateTime time, Protocol.Events id, ushort details)
        {
            Protocol.Event e = new Protocol.Event();
            e.dateTime = e.dateTime.FromSystemDateTime(time);
            e.referenceNumber = (uint)m_log.Count + 1;
            e.eventId = id;
            e.details = details;
            e.crc = e.CalculateCrc();
            m_log.Add(e);
            Put(OffNumEvents, BitConverter.GetBytes((uint)m_log.Count));
            Put(OffLastEvent, BitConverter.GetBytes((ushort)id));
        }

        void Put(int offset, byte[] bytes)
        {
            Array.Copy(bytes, 0, Blocks[StatusType], offset, bytes.Length);
        }

        void SetState(Protocol.HandsetStatus.HandsetState state, Protocol.HandsetStatus.HandsetBasicState basic)
        {
            Blocks[StatusType][OffState] = (byte)state;
            Blocks[StatusType][OffBasic] = (byte)basic;
        }

        protected override void SendStatus()
        {
            if (InBootloader)
                Reply(Protocol.PacketType.PRO_PKT_TYPE_BOOT_STATUS, new byte[64]);
            else
                Reply(StatusType, StatusBlock());
        }

        protected override byte[] StatusBlock()
        {
            Put(OffClock, new Protocol.DateTime250().FromSystemDateTime(Clock).ToByteArray());
            return Blocks[StatusType];
        }

        protected override void OnCommand(Protocol.CommandPacket cp)
        {
            switch (cp.command)
            {
                case Protocol.Commands.PRO_CMD_READ_SOFTWARE_FLEX_FIELD:
                    if (m_flex.Count == 0)
                        Reply(Protocol.PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD, new Protocol.FlexField { lastPacket = 1 }.ToByteArray());
                    foreach (byte[] block in m_flex)
                        Reply(Protocol.PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD, block);
                    break;
                case Protocol.Commands.PRO_CMD_ZAP_SOFTWARE_FLEX_FIELD:
                    m_flex.Clear();
                    break;
                case Protocol.Commands.PRO_CMD_ZAP_HANDSET_OPTIONS_PKT:
                    SeedOptions();
                    break;
                case Protocol.Commands.PRO_CMD_READ_EVENT_LOG_DATA_PKT:
                    m_logNext = (int)cp.detail1;
                    SendLogBlock();
                    break;
                case Protocol.Commands.PRO_CMD_HS_ACK_LAST_PACKET:
                case Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET:   // the sampler's ack of a block
                    if (m_logNext >= 0)
                        SendLogBlock();
                    else
                        base.OnCommand(cp);   // a photo download's next packet
                    break;
                case Protocol.Commands.PRO_CMD_STOP_SENDING_EVENT_DATA:
                    m_logNext = -1;
                    base.OnCommand(cp);
                    break;
                case Protocol.Commands.PRO_CMD_CLEAR_EVENT_LOG_DATA:
                    m_log.Clear();
                    Put(OffNumEvents, BitConverter.GetBytes(0u));
                    break;
                case Protocol.Commands.PRO_CMD_DO_WET_BATH_CALIBRATION:
                case Protocol.Commands.PRO_CMD_DO_WET_BATH_SIMULATOR_TEST:
                case Protocol.Commands.PRO_CMD_DO_HUMAN_ALCOHOL_TEST:
                case Protocol.Commands.PRO_CMD_VALIDATE_CALIBRATION:
                    m_test = cp.command;
                    Blocks[StatusType][OffCalFinished] = 0;
                    Blocks[StatusType][OffTestFinished] = 0;
                    Enter(Phase.Warmup, 3000);
                    break;
                case Protocol.Commands.PRO_CMD_BLOW_DRY_GAS:
                    if (m_phase == Phase.WaitBlow)
                        Enter(Phase.Blowing, 1000);
                    break;
                case Protocol.Commands.PRO_CMD_ERASE_APPLICATION:
                    Type = m_bootType;
                    Firmware = 2001;
                    m_image = new List<byte>();
                    m_imageSum = 0;
                    break;
                default:
                    base.OnCommand(cp);
                    break;
            }
        }

        void SendLogBlock()
        {
            Protocol.EventLogData data = new Protocol.EventLogData();
            int n = Math.Max(0, Math.Min(Protocol.EventLogData.EVENTS_PER_BLOCK, m_log.Count - m_logNext));
            for (int i = 0; i < n; i++)
                data.events[i] = m_log[m_logNext + i];
            data.numberOfFirstEvent = (uint)m_logNext;
            data.numberOfEventsPopulated = (uint)n;
            m_logNext = n < Protocol.EventLogData.EVENTS_PER_BLOCK ? -1 : m_logNext + n;
            Reply(Protocol.PacketType.PRO_PKT_TYPE_EVT_LOG_DATA, data.ToByteArray());
        }

        protected override void OnData(Protocol.GenericPkt pkt)
        {
            switch (pkt.pktPreamble.pktType)
            {
                case Protocol.PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD:
                    byte[] block = new byte[pkt.pktPreamble.blockLength];
                    Array.Copy(pkt.block, block, block.Length);
                    if (block.Length > 7 && block[7] == 0)
                        m_flex.Clear();
                    m_flex.Add(block);
                    Ack(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, (uint)pkt.pktPreamble.pktType, 0);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_NEW_EVENT:
                    Protocol.EventPacket ep = new Protocol.EventPacket();
                    int index = 0;
                    ep.Parse(ref pkt.block, ref index);
                    AddEvent(ep.newEvent.dateTime.ToSystemDateTime(), ep.newEvent.eventId, (ushort)ep.newEvent.details);
                    Ack(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, (uint)pkt.pktPreamble.pktType, 0);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_BINARY_IMAGE:
                    Protocol.BinaryImage bin = new Protocol.BinaryImage();
                    bin.ParseBlock(ref pkt);
                    uint sum = 0;
                    for (int i = 0; i < bin.binaryLength; i++)
                        sum += bin.binary[i];
                    if (m_image != null)
                        m_image.AddRange(bin.binary);
                    Ack(InBootloader ? Protocol.PacketType.PRO_PKT_TYPE_BOOTLOADER_COMMAND : Protocol.PacketType.PRO_PKT_TYPE_COMMAND, (uint)pkt.pktPreamble.pktType, sum);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_APP_DESCRIPTOR:
                    if (InBootloader)
                    {
                        Protocol.AppDescriptor app = new Protocol.AppDescriptor();
                        app.ParseBlock(ref pkt);
                        int length = (int)(app.endAddress - app.startAddress);
                        FirmwareImage = m_image.GetRange(0, Math.Min(length, m_image.Count)).ToArray();
                        FirmwareChecksum = app.pcChecksum;
                        Type = m_appType;
                        m_appFirmware = ImageVersion(FirmwareImage) ?? m_appFirmware;
                        Firmware = m_appFirmware;
                        Console.WriteLine("Firmware image taken: " + FirmwareImage.Length + " bytes, now running " + Firmware);
                        m_image = null;
                    }
                    break;
                default:
                    base.OnData(pkt);
                    break;
            }
        }

        /// <summary>The version an image carries: the number its text ends with (the stand-in images end so, "... Handset 1116"), else none.</summary>
        static ushort? ImageVersion(byte[] image)
        {
            string s = System.Text.Encoding.ASCII.GetString(image).TrimEnd('\0', ' ', '\r', '\n');
            int i = s.Length;
            while (i > 0 && char.IsDigit(s[i - 1]))
                i--;
            ushort v;
            return ushort.TryParse(s.Substring(i), out v) ? v : (ushort?)null;
        }

        void Enter(Phase phase, int ms)
        {
            m_phase = phase;
            m_phaseEnd = DateTime.Now.AddMilliseconds(ms);
            switch (phase)
            {
                case Phase.Warmup: SetState(Protocol.HandsetStatus.HandsetState.WAIT_FOR_CALIBRATION_WARMUP, Protocol.HandsetStatus.HandsetBasicState.WAIT_FOR_PUFF); break;
                case Phase.WaitBlow: SetState(Protocol.HandsetStatus.HandsetState.WAIT_FOR_CALIBRATION_BLOW, Protocol.HandsetStatus.HandsetBasicState.WAIT_FOR_BLOW); break;
                case Phase.Blowing: SetState(Protocol.HandsetStatus.HandsetState.BLOWING_CALIBRATION, Protocol.HandsetStatus.HandsetBasicState.BLOWING); break;
                case Phase.Results: SetState(Protocol.HandsetStatus.HandsetState.WAIT_FOR_CAL_RESULTS, Protocol.HandsetStatus.HandsetBasicState.ANALYZING); break;
                default: SetState(Protocol.HandsetStatus.HandsetState.RUN, Protocol.HandsetStatus.HandsetBasicState.IDLE); break;
            }
        }

        /// <summary>Runs the test: warmup (acsmTimer counts down), the blow (by the gas command, or by hand after 2 s), analysis, result.</summary>
        void Tick(object state)
        {
            lock (Sync)
            {
                if (m_phase == Phase.Idle)
                    return;
                int left = (int)Math.Ceiling((m_phaseEnd - DateTime.Now).TotalSeconds);
                Put(OffTimer, BitConverter.GetBytes((uint)Math.Max(0, left)));
                if (DateTime.Now < m_phaseEnd)
                    return;
                if (m_phase == Phase.Warmup)
                    Enter(Phase.WaitBlow, 2000);
                else if (m_phase == Phase.WaitBlow)
                    Enter(Phase.Blowing, 1000);
                else if (m_phase == Phase.Blowing)
                    Enter(Phase.Results, 500);
                else if (m_phase == Phase.Results)
                    Finish();
            }
        }

        void Finish()
        {
            byte[] fc = Blocks[Protocol.PacketType.PRO_PKT_TYPE_FC_ANALYSIS];
            Array.Copy(BitConverter.GetBytes(m_brac), 0, fc, OffBracFloat, 4);
            Array.Copy(BitConverter.GetBytes((ushort)Math.Round(m_brac * 1000)), 0, fc, OffBrac, 2);
            Put(OffGain, BitConverter.GetBytes((ushort)128));
            // A calibration whose fuel cell reads no alcohol fails on the unit.
            bool failed = m_test == Protocol.Commands.PRO_CMD_DO_WET_BATH_CALIBRATION && m_brac <= 0;
            Protocol.Events evt = failed ? Protocol.Events.EVENT_HS_FAILED_CALIBRATION_FC
                : m_test == Protocol.Commands.PRO_CMD_DO_WET_BATH_CALIBRATION ? Protocol.Events.EVENT_HS_CALIBRATION
                : m_test == Protocol.Commands.PRO_CMD_VALIDATE_CALIBRATION ? Protocol.Events.EVENT_HS_CALIBRATION_VALIDATED
                : m_test == Protocol.Commands.PRO_CMD_DO_HUMAN_ALCOHOL_TEST ? Protocol.Events.EVENT_HS_BRAC
                : Protocol.Events.EVENT_HS_BRAC_CALIBRATION_STABILITY;
            AddEvent(Clock, evt, (ushort)Math.Round(m_brac * 10000));   // the event's BrAC in 1/10000 g/210L, as Event.ExtractDetails reads it
            if (m_test == Protocol.Commands.PRO_CMD_DO_WET_BATH_CALIBRATION && !failed)   // the calibration block's date follows its 7-byte preamble
                new Protocol.DateTime250().FromSystemDateTime(Clock).ToByteArray().CopyTo(Blocks[Protocol.PacketType.PRO_PKT_TYPE_HANDSET_CALIBRATION], 7);
            Blocks[StatusType][OffCalFinished] = 1;
            Blocks[StatusType][OffTestFinished] = 1;
            Enter(Phase.Idle, 0);
        }
    }
}
