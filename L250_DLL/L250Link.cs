/*
 * Turns packets into checksummed frames written to an FTDI device, and routes each decoded
 * incoming frame to the cached block object that matches its type and, for some types, its source
 * device. Each received frame from a known sender also refreshes that sender's DeviceInfo. The
 * connection monitor timer later marks an entry disconnected after 65 s of silence, and the stored
 * serials address devices when the PC hands them the bus. Outbound packets wait in
 * m_outBoundPackets and are written when a device hands the bus to the PC with SLAVE_SPEAK. Once
 * mastering has started, a background thread flushes that queue instead and, when idle, hands the
 * bus to one connected unit in rotation a little over every half second. The keep-awake timer
 * reads connected units' status under m_commandLock, and the VMS/ISA calls request unit info and
 * switch mastering on.
 */
using System;
using System.Text;
using System.Threading;
using System.Timers;

namespace L250_DLL
{
    /// <summary>
    /// The link layer: frame writer, packet dispatch, PC bus mastering, device lookups and the
    /// connection monitor / keep-awake timers that Connect starts.
    /// </summary>
    public partial class L250
    {
        /// <summary>A device that sent nothing for this long (two keep-awake periods and a margin) is dropped.</summary>
        private const int DEVICE_SILENT_TIMEOUT_MS = 65000;
        /// <summary>
        /// The idle master's poll period: more than this many ms must pass between hand-overs, so
        /// with all eight units connected each one is polled a little less often than every 4 s.
        /// </summary>
        private const int MASTER_POLL_MS = 500;
        /// <summary>Held by a command from its send until its ack is in (SendCommand), and by the keep-awake round.</summary>
        private readonly object m_commandLock = new object();

        /// <summary>
        /// Builds the wire frame of a packet: preamble, blockLength bytes of block, the 16-bit wrapping sum
        /// of every byte after STX (low byte first) and ETX.
        /// </summary>
        public static byte[] BuildFrame(Protocol.GenericPkt pkt)
        {
            int len = pkt.pktPreamble.blockLength;
            // Array.Resize on a null block creates a zeroed array of len bytes, and on a short
            // block pads it with zeros, so ToByteArray always has blockLength bytes to work with;
            // a longer block is left as it is.
            if (pkt.block == null || pkt.block.Length < len)
                Array.Resize(ref pkt.block, len);
            byte[] frame = pkt.ToByteArray(len);
            // The sum covers frame[1] up to the byte before the three trailer slots, so the
            // leading byte and the trailer are excluded; ushort addition wraps modulo 65536, e.g.
            // bytes 0xFF, 0xFF, 0x03 sum to 0x0201, written as 0x01 then 0x02.
            ushort crc = 0;
            for (int i = 1; i < frame.Length - 3; i++)
                crc += frame[i];
            pkt.crc = crc;
            frame[frame.Length - 3] = (byte)crc;
            frame[frame.Length - 2] = (byte)(crc >> 8);
            frame[frame.Length - 1] = Protocol.ETX;
            return frame;
        }

        /// <summary>
        /// Writes are serialised with _writeLock so frames from different threads cannot interleave
        /// on the FTDI device; a failed write is only logged at DEBUG, so callers get no error
        /// back.
        /// </summary>
        private void WritePacket(ref Protocol.GenericPkt pkt)
        {
            byte[] frame = BuildFrame(pkt);
            uint written = 0;
            FTD2XX_NET.FTDI.FT_STATUS status;
            lock (_writeLock)
            {
                status = m_ftdiDevice.Write(frame, frame.Length, ref written);
            }
            if (status != FTD2XX_NET.FTDI.FT_STATUS.FT_OK)
                Log(LogLevel.DEBUG, "FTDI: Write failed: " + status.ToString());
            // The raw-data hook gets the exact bytes handed to the device, checksum and ETX
            // included, and only after the write was attempted.
            if (RawDataEnabled)
                OnRawDataReceived(frame, frame.Length, false);
            Log(LogLevel.VERBOSE, "Sent " + pkt.pktPreamble.pktType.ToString() + " to " + pkt.pktPreamble.destDevice.ToString());
        }

        /// <summary>
        /// Called by the decoder for every good frame in m_buildPkt: records the sender, caches the block in
        /// its field, then tells the packet monitor so waiters see the parsed data.
        /// </summary>
        private void ProcessPacket()
        {
            // pkt is a new object built from m_buildPkt, which is then replaced by a fresh packet,
            // so the decoder assembles the next frame into a different object from the one
            // dispatched here and kept in m_rxPkt.
            Protocol.GenericPkt pkt = new Protocol.GenericPkt(m_buildPkt);
            Protocol.PacketPreamble pre = pkt.pktPreamble;
            m_rxPkt = pkt;
            m_buildPkt = new Protocol.GenericPkt();

            // The sender is recorded before parsing, so a frame whose block fails to parse still
            // marks its device connected and resets its silence timer; m_deviceDetected is set for
            // any good frame, even from a type InfoOf does not map.
            UpdateDeviceInfo(pre);
            m_deviceDetected = true;

            // A parse failure is logged and swallowed so one bad block cannot stop the receive
            // path, and the packet monitor below is still told a packet of that type arrived.
            try
            {
                DispatchPacket(ref pkt);
            }
            catch (Exception ex)
            {
                Log(LogLevel.DEBUG, "Failed to parse " + pre.pktType.ToString() + " from " + pre.sourceDevice.ToString() + ": " + ex.Message);
            }

            // Only types below PRO_LAST_PKT_TYPE reach the packet monitor; anything at or above
            // that bound is dispatched but wakes no waiter.
            if (pre.pktType < Protocol.PacketType.PRO_LAST_PKT_TYPE)
                m_pktMonitor.SetPacketReceived(ref pkt);
        }

        /// <summary>
        /// Parses the block into the single cached object for its type, so each packet replaces the
        /// previous data of that kind; where devices share a packet type the source picks the
        /// target, and types with no case are dropped unparsed.
        /// </summary>
        private void DispatchPacket(ref Protocol.GenericPkt pkt)
        {
            Protocol.DeviceType src = pkt.pktPreamble.sourceDevice;
            switch (pkt.pktPreamble.pktType)
            {
                // A handset-status packet from the PAMV3 sampler fills the sampler's status, not
                // the handset's.
                case Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS:
                    if (src == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE)
                        m_PamV3SamplerStatus.ParseBlock(ref pkt);
                    else
                        m_HandsetStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_PAMV3_SAMPLER_STATUS:
                    m_PamV3SamplerStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_RELAY_STATUS:
                    m_RelayStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_CAMERA_250_STATUS:
                    m_CameraStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_RTU_STATUS:
                    m_RtuStatus.ParseBlock(ref pkt);
                    break;
                // MMU status is split by source: the sampler's goes to its own status, any other
                // sender's to the PAMV3 controller status.
                case Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS:
                    if (src == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE)
                        m_PamV3SamplerStatus.ParseBlock(ref pkt);
                    else
                        m_PamV3ControllerStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_CELL_APP_STATUS:
                    m_CellAppStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS:
                    m_HsOptions.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS:
                    m_CamOptions.ParseBlock(ref pkt);
                    break;
                // Options from the MMU base or the sampler are read as PAMV3 options; from any
                // other source as PAMV2 options.
                case Protocol.PacketType.PRO_PKT_TYPE_MMU_OPTIONS:
                    if (src == Protocol.DeviceType.PRO_MMU_BASE_DEVICE || src == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE)
                        m_PamV3Options.ParseBlock(ref pkt);
                    else
                        m_PamV2Options.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING:
                    m_Engineering.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_DATES:
                    m_Dates.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD:
                    m_FlexField.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_HANDSET_CALIBRATION:
                    m_Calibration.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_SERVICE_PROVIDER:
                    m_ServiceProvider.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_USER:
                    m_UserInfo.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_BLOW:
                    m_Blow.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_FC_ANALYSIS:
                    m_FcAnalysis.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_COMMAND:
                case Protocol.PacketType.PRO_PKT_TYPE_BOOTLOADER_COMMAND:
                    m_CommandIn.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_BINARY_IMAGE:
                    m_BinaryImage.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_APP_DESCRIPTOR:
                    m_AppDescriptor.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_BOOT_STATUS:
                    // Boot status is kept per bootloader type; for a sender BootStatusOf does not
                    // map, such as the VMS or ISA bootloaders, it returns null and the packet is
                    // ignored.
                    Protocol.BootStatus boot = BootStatusOf(src);
                    if (boot != null)
                        boot.ParseBlock(ref pkt);
                    break;
                // Event-log blocks count only while a download is running. The count the device
                // claims is clamped to EVENTS_PER_BLOCK, so a block claiming more adds just that
                // many entries; m_eventList is filled under its own lock, while m_numEventsRx is
                // updated outside it.
                case Protocol.PacketType.PRO_PKT_TYPE_EVT_LOG_DATA:
                    if (m_downloadingEventLog)
                    {
                        Protocol.EventLogData data = new Protocol.EventLogData();
                        data.ParseBlock(ref pkt);
                        int populated = (int)Math.Min(data.numberOfEventsPopulated, (uint)Protocol.EventLogData.EVENTS_PER_BLOCK);
                        lock (m_eventList)
                            for (int i = 0; i < populated; i++)
                                m_eventList.Add(data.events[i]);
                        m_numEventsRx += populated;
                    }
                    break;
                // Both image packet types are kept only during a photo-log download; outside it
                // they are dropped.
                case Protocol.PacketType.PRO_PKT_TYPE_DOWNLOAD_IMAGES:
                case Protocol.PacketType.PRO_PKT_TYPE_READ_IMAGE_DATA:
                    if (m_downloadingPhotoLog)
                        AddImagePacket(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_SLAVE_SPEAK:
                    // The bus is handed to the PC: whatever is queued goes out now.
                    if (pkt.pktPreamble.destDevice == Protocol.DeviceType.PRO_PC_DEVICE && !m_continueMaster)
                        FlushOutbound();
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_HELLO:
                    m_VmsHello.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_STATUS:
                    m_VmsStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_UNIT_INFO:
                    m_VmsUnitInfo.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_CONFIG:
                    m_VmsConfiguration.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_CALIBRATION_STATUS:
                    m_VmsCalibrationStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_OVERRIDE_LIMITS:
                    m_VmsOverrideLimits.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_STATUS:
                    m_IsamStatus.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_CONFIG:
                    m_IsamConfig.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_UNIT_INFO:
                    m_IsamUnitInfo.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_SERVICE_INFO:
                    m_IsamServiceInfo.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_SERVICE_INFO_LEGACY:
                    m_IsamServiceInfo_Legacy.ParseBlock(ref pkt);
                    break;
                case Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_SERVER_CONFIG:
                    m_IsamServerConfig.ParseBlock(ref pkt);
                    break;
            }
        }

        /// <summary>The DeviceInfo a device type reports into; bootloaders share their application's.</summary>
        private DeviceInfo InfoOf(Protocol.DeviceType device)
        {
            // Application and bootloader types of a unit map to the same DeviceInfo, so a unit's
            // bootloader packets update the same entry and UpdateDeviceInfo tells them apart by
            // flags; VMS and ISA have no bootloader-application case, and broadcast, PC or other
            // types give null.
            switch (device)
            {
                case Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE:
                case Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_APPLICATION_DEVICE:
                    return handsetInfo;
                case Protocol.DeviceType.PRO_FC250_RELAY_DEVICE:
                case Protocol.DeviceType.PRO_RELAY_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_RELAY_BOOTLOADER_APPLICATION_DEVICE:
                    return relayInfo;
                case Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE:
                case Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_APPLICATION_DEVICE:
                    return cameraInfo;
                case Protocol.DeviceType.PRO_FC250_RTU_DEVICE:
                case Protocol.DeviceType.PRO_RTU_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_RTU_BOOTLOADER_APPLICATION_DEVICE:
                    return rtuInfo;
                case Protocol.DeviceType.PRO_MMU_BASE_DEVICE:
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_APPLICATION_DEVICE:
                    return pamV3ControllerInfo;
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE:
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE:
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_APPLICATION_DEVICE:
                    return pamV3SamplerInfo;
                case Protocol.DeviceType.PRO_CELL_APP_DEVICE:
                    return cellAppInfo;
                case Protocol.DeviceType.PRO_VMSM_DEVICE:
                case Protocol.DeviceType.PRO_VMSM_BOOTLOADER_DEVICE:
                    return vmsInfo;
                case Protocol.DeviceType.PRO_ISAM_DEVICE:
                case Protocol.DeviceType.PRO_ISAM_BOOTLOADER_DEVICE:
                    return isamInfo;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Maps only the six bootloader types that have a boot-status block; every other type,
        /// bootloader or not, gives null.
        /// </summary>
        private Protocol.BootStatus BootStatusOf(Protocol.DeviceType device)
        {
            switch (device)
            {
                case Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE: return m_HandsetBootStatus;
                case Protocol.DeviceType.PRO_RELAY_BOOTLOADER_DEVICE: return m_RelayBootStatus;
                case Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE: return m_CameraBootStatus;
                case Protocol.DeviceType.PRO_RTU_BOOTLOADER_DEVICE: return m_RtuBootStatus;
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_DEVICE: return m_PamV3ControllerBootStatus;
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE: return m_PamV3SamplerBootStatus;
                default: return null;
            }
        }

        /// <summary>
        /// Refreshes the sender's DeviceInfo from the preamble of each good frame; senders InfoOf
        /// does not map are ignored. The connect message is logged only on the change from
        /// disconnected to connected, so a steady stream of packets logs it once.
        /// </summary>
        private void UpdateDeviceInfo(Protocol.PacketPreamble pre)
        {
            DeviceInfo info = InfoOf(pre.sourceDevice);
            if (info == null)
                return;
            string name = pre.sourceDevice.ToString();
            if (!info.isConnected)
                Log(LogLevel.DEBUG, "Device connected: " + name + " " + pre.sourceSerial.ToString() + " v" + pre.fwVersion.ToString());
            info.isConnected = true;
            info.serial = (int)pre.sourceSerial;
            info.serialString = pre.sourceSerial.ToString();
            info.firmwareVersion = pre.fwVersion;
            info.firmwareVersionString = pre.fwVersion.ToString();
            // Both flags come from the enum member's name: a _BOOTLOADER_DEVICE type sets
            // isBootloader, a _BOOTLOADER_APPLICATION_DEVICE type sets isBootUpdater (it ends in
            // _APPLICATION_DEVICE, so not both), and an application type clears both; renaming
            // members changes these flags.
            info.isBootloader = name.EndsWith("_BOOTLOADER_DEVICE");
            info.isBootUpdater = name.EndsWith("_BOOTLOADER_APPLICATION_DEVICE");
            // MonitorDeviceConnections compares this time against DEVICE_SILENT_TIMEOUT_MS.
            info.lastPacketRx = DateTime.Now;
        }

        /// <summary>Serial of the connected device of this type, 0 when none is known.</summary>
        private uint GetDeviceSerial(Protocol.DeviceType device)
        {
            DeviceInfo info = InfoOf(device);
            // A negative stored serial counts as unknown and yields 0; a device dropped for
            // silence still returns its last serial, since the monitor clears only isConnected.
            return (info == null || info.serial < 0) ? 0u : (uint)info.serial;
        }

        /// <summary>Firmware version the device reports in its packets, 0 when none is known.</summary>
        private int GetDeviceVersion(Protocol.DeviceType device)
        {
            DeviceInfo info = InfoOf(device);
            return info == null ? 0 : info.firmwareVersion;
        }

        /// <summary>True when the image holds the text (ASCII) anywhere.</summary>
        private bool SearchBinaryHeader(ref byte[] binaryImage, string text)
        {
            // Plain scan: each start position i is tried byte by byte, e.g. key "AB" in the bytes
            // "xxAB" fails at i = 0 and 1 and matches at i = 2. Encoding.ASCII turns non-ASCII
            // characters of text into '?', so such text searches for '?'.
            byte[] key = Encoding.ASCII.GetBytes(text);
            // A null image or empty text gives false, and an image shorter than the key never
            // enters the loop, so it gives false too.
            if (binaryImage == null || key.Length == 0)
                return false;
            for (int i = 0; i <= binaryImage.Length - key.Length; i++)
            {
                int j = 0;
                while (j < key.Length && binaryImage[i + j] == key[j])
                    j++;
                if (j == key.Length)
                    return true;
            }
            return false;
        }

        #region Mastering
        /// <summary>
        /// The PC becomes bus master: a thread sends the queued packets in order. It first hands the bus
        /// round once so that a device on the line answers.
        /// </summary>
        private void StartMastering()
        {
            // The flag is set before the liveness check so an already running thread keeps
            // looping; a second thread is not started while one is alive. The background flag
            // keeps the thread from holding the process open.
            m_continueMaster = true;
            if (m_thrdPcMaster != null && m_thrdPcMaster.IsAlive)
                return;
            m_thrdPcMaster = new Thread(PcMasterThread);
            m_thrdPcMaster.Name = "PC Master Thread";
            m_thrdPcMaster.IsBackground = true;
            m_thrdPcMaster.Start();
        }

        /// <summary>
        /// Runs until m_continueMaster is cleared or m_forceShutdown is set. Queued packets come
        /// first: while FlushOutbound sends anything the loop restarts at once, and the rotating
        /// poll and the short wait happen only when the queue was empty.
        /// </summary>
        private void PcMasterThread()
        {
            // The first hand-over goes to the broadcast type, whose serial is 0 because InfoOf has
            // no entry for it.
            SendMasterPacket(Protocol.DeviceType.PRO_BROADCAST_DEVICE, false);
            DateTime lastPoll = DateTime.Now;
            int next = 0;
            while (m_continueMaster && !m_forceShutdown)
            {
                if (FlushOutbound())
                    continue;
                // An idle master hands the bus to each connected unit in turn so it can report; ISA
                // units only while their session is kept alive.
                if ((DateTime.Now - lastPoll).TotalMilliseconds > MASTER_POLL_MS)
                {
                    Protocol.DeviceType[] units = { Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE,
                        Protocol.DeviceType.PRO_FC250_RTU_DEVICE, Protocol.DeviceType.PRO_MMU_BASE_DEVICE, Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE, Protocol.DeviceType.PRO_VMSM_DEVICE, Protocol.DeviceType.PRO_ISAM_DEVICE };
                    // Round-robin from next: the first connected, eligible unit gets the bus and
                    // next moves past it, so at most one unit is polled per period. E.g. with next
                    // = 0, handset absent and relay connected, the relay is chosen at i = 1 and
                    // next becomes 2; if none qualifies, next stays put.
                    for (int i = 0; i < units.Length; i++)
                    {
                        Protocol.DeviceType unit = units[(next + i) % units.Length];
                        if (DeviceIsConnected(unit) && (m_holdOffMastering || !IsIsaDevice(unit)))
                        {
                            next = (next + i + 1) % units.Length;
                            SendMasterPacket(unit, false);
                            break;
                        }
                    }
                    // lastPoll resets even when no unit qualified, so attempts stay more than
                    // MASTER_POLL_MS apart.
                    lastPoll = DateTime.Now;
                }
                // Waits at most 5 ms, less if the event is signalled, so newly queued packets go
                // out soon while an idle loop stays cheap.
                m_vmsPacketQueuedEvent.WaitOne(5);
            }
        }

        /// <summary>Writes every queued packet; a packet leaves the queue only once written. True if any was sent.</summary>
        private bool FlushOutbound()
        {
            bool sent = false;
            while (!m_forceShutdown)
            {
                Protocol.GenericPkt pkt;
                // The head is peeked under the lock and written outside it, so other threads can
                // enqueue during a slow write; it is dequeued only if the same object is still at
                // the head, so a queue changed meanwhile does not lose a different packet.
                lock (m_outBoundPackets)
                {
                    if (m_outBoundPackets.Count == 0)
                        break;
                    pkt = m_outBoundPackets.Peek();
                }
                WritePacket(ref pkt);
                lock (m_outBoundPackets)
                {
                    if (m_outBoundPackets.Count > 0 && ReferenceEquals(m_outBoundPackets.Peek(), pkt))
                        m_outBoundPackets.Dequeue();
                }
                // A failed write is only logged by WritePacket, so the packet still leaves the
                // queue and counts as sent.
                sent = true;
            }
            return sent;
        }

        /// <summary>Hands the bus to the device (SLAVE_SPEAK); keepBus tells it the PC has more to say after.</summary>
        private void SendMasterPacket(Protocol.DeviceType device, bool keepBus)
        {
            // Builds an empty SLAVE_SPEAK frame addressed by type and by the unit's last known
            // serial (0 if unknown), and passes it to SendPacket with true rather than straight to
            // WritePacket.
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_SLAVE_SPEAK;
            pkt.pktPreamble.expectMorePackets = keepBus ? (ushort)1 : (ushort)0;
            pkt.pktPreamble.blockLength = 0;
            SendPacket(ref pkt, true);
        }

        /// <summary>An ISA unit answered: keep mastering the bus for it.</summary>
        private void HoldOffMasteringEnd()
        {
            // Setting the flag first lets PcMasterThread include ISA units in its rotation as soon
            // as it runs.
            m_holdOffMastering = true;
            StartMastering();
        }
        #endregion

        #region Connection timers
        /// <summary>
        /// Timer handler over the nine DeviceInfo entries, all of which must be non-null. A
        /// connected entry silent for more than 65000 ms is marked disconnected, e.g. a last packet
        /// 70 s ago drops it while 60 s keeps it; only isConnected is cleared.
        /// </summary>
        private void MonitorDeviceConnections(object sender, ElapsedEventArgs e)
        {
            DeviceInfo[] all = { handsetInfo, relayInfo, cameraInfo, rtuInfo, pamV3ControllerInfo, pamV3SamplerInfo, cellAppInfo, vmsInfo, isamInfo };
            foreach (DeviceInfo info in all)
            {
                if (info.isConnected && (DateTime.Now - info.lastPacketRx).TotalMilliseconds > DEVICE_SILENT_TIMEOUT_MS)
                {
                    info.isConnected = false;
                    Log(LogLevel.DEBUG, "Device disconnected: serial " + info.serialString);
                }
            }
        }

        /// <summary>Asks every connected unit for its status so none of them goes to sleep.</summary>
        private void KeepDevicesAwake(object sender, ElapsedEventArgs e)
        {
            // Waits out a command awaiting its ack and skips a running log download, whose waits would take
            // the status reads' acks for their own; these acks are awaited before the next command goes.
            lock (m_commandLock)
            {
                // A running download makes the whole round a no-op until the next tick.
                if (m_downloadingEventLog || m_downloadingPhotoLog)
                    return;
                // Six unit types are read here; cell app, VMS and ISA units are not. C# locks are
                // reentrant, so SendCommand taking m_commandLock again on this thread does not
                // block.
                if (handsetInfo.isConnected)
                    SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, false, 0, 0, 0, false, true);
                if (relayInfo.isConnected)
                    SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.Commands.PRO_REL_CMD_READ_RELAY_STATUS_PKT, false, 0, 0, 0, false, true);
                if (cameraInfo.isConnected)
                    SendCommand(Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, false, 0, 0, 0, false, true);
                if (rtuInfo.isConnected)
                    SendCommand(Protocol.DeviceType.PRO_FC250_RTU_DEVICE, Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, false, 0, 0, 0, false, true);
                if (pamV3ControllerInfo.isConnected)
                    SendCommand(Protocol.DeviceType.PRO_MMU_BASE_DEVICE, Protocol.Commands.PRO_HMB_CMD_READ_STATUS_PKT, false, 0, 0, 0, false, true);
                if (pamV3SamplerInfo.isConnected)
                    SendCommand(Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE, Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, false, 0, 0, 0, false, true);
            }
        }
        #endregion

        #region VMS / ISA
        /// <summary>
        /// Returns null when GetCommandedPacket gives 0 or less; otherwise a new object built from
        /// the cached m_VmsUnitInfo rather than the field itself, which later packets overwrite.
        /// </summary>
        public Protocol.VmsUnitInfo VmsGetUnitInfo()
        {
            if (GetCommandedPacket(Protocol.DeviceType.PRO_VMSM_DEVICE, Protocol.Commands.PRO_VMS_CMD_REQ_PKT, Protocol.PacketType.PRO_PKT_TYPE_VMS_UNIT_INFO, (ushort)Protocol.PacketType.PRO_PKT_TYPE_VMS_UNIT_INFO) <= 0)
                return null;
            return new Protocol.VmsUnitInfo(m_VmsUnitInfo);
        }

        /// <summary>The ISA unit info; the last one received (blank before any) when the request fails.</summary>
        public Protocol.IsamUnitInfo IsamGetUnitInfo()
        {
            // Unlike VmsGetUnitInfo this never returns null, so a caller cannot tell a failed
            // request from a fresh reply.
            GetCommandedPacket(Protocol.DeviceType.PRO_ISAM_DEVICE, Protocol.Commands.PRO_VMS_CMD_REQ_PKT, Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_UNIT_INFO, (ushort)Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_UNIT_INFO);
            return new Protocol.IsamUnitInfo(m_IsamUnitInfo);
        }

        /// <summary>While kept alive the PC masters the bus and polls the VMS unit with the others.</summary>
        public void VmsKeepAlive(bool keepAlive)
        {
            // Turning keep-alive off only clears the flag: the master thread keeps running, just
            // without units for which IsIsaDevice is true in its rotation.
            m_holdOffMastering = keepAlive;
            if (keepAlive)
                StartMastering();
        }
        #endregion
    }
}
