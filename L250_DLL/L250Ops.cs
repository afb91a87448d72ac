/*
 * Turns the L250 calls for logs, photos, tests, firmware and settings into protocol commands and
 * packets, sent through SendCommand, SendPacket and the packet monitor. Event log and photo
 * downloads share one background worker, LogDownloadMonitor, which picks its job from the
 * m_downloadingEventLog and m_downloadingPhotoLog flags; these must be set before the worker
 * starts. Tests run on their own thread, which polls the handset or sampler status every half
 * second and raises progress and result events. Block writes such as engineering, factory and
 * service provider are read back by SendAndConfirmPacket. Most other members wrap a single command
 * and treat a result of 0 or below as failure.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;

namespace L250_DLL
{
    /// <summary>
    /// Operations FC250 drives: event log and photo download, calibration and test runs, firmware upload,
    /// engineering and service settings, and the single commands (tones, LEDs, power, events).
    /// </summary>
    public partial class L250
    {
        /// <summary>
        /// How long the worker waits for each next log or photo block. A timeout ends the download
        /// as PARTIAL if at least one event or image has arrived, and as FAIL otherwise.
        /// </summary>
        private const int LOG_PACKET_TIMEOUT_MS = 5000;
        /// <summary>
        /// Pause between two status polls in CalibrationThread.
        /// </summary>
        private const int CAL_POLL_MS = 500;
        /// <summary>
        /// Fifteen minutes. A test still running after this ends as CANCELLED, the same result as
        /// StopCalibration or a lost connection.
        /// </summary>
        private const int CAL_TIMEOUT_MS = 15 * 60 * 1000;
        /// <summary>
        /// StopCalibration sets this from any thread; CalibrationThread checks it once per poll.
        /// StartCalibration resets it before each run.
        /// </summary>
        private bool m_cancelCalibration;
        /// <summary>
        /// Number of bytes written so far into the image being assembled. It is the offset where
        /// the next packet's data goes and, on the last packet, the size the buffer is trimmed to.
        /// </summary>
        private int m_numImageBytes;

        #region Event log
        /// <summary>
        /// Starts the download of a device's event log. Progress comes as LogDownloadProgress, the end as
        /// LogDownloadResult; GetEventLog then holds the events. Returns 1 when started.
        /// </summary>
        public int StartLogDownload(Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            // Checked before anything is cleared, so a refused call leaves the previous log in
            // place.
            if (!DeviceIsConnected(device))
                return LogReturn(-1, "Log download: " + device.ToString() + " not connected");
            // The same worker serves photo downloads, so a running photo download also returns -3
            // here.
            if (bwLogDownloadMonitor != null && bwLogDownloadMonitor.IsBusy)
                return LogReturn(-3, "Log download already running");
            // Cleared under the lock that GetEventLog copies under, so a reader never sees a
            // half-cleared list.
            lock (m_eventList)
                m_eventList.Clear();
            m_numEventsRx = 0;
            m_numEventsRequested = 0;
            m_logTargetDevice = device;
            // The worker reads these flags when it starts, so they must be set before
            // StartLogMonitorWorker.
            m_downloadingPhotoLog = false;
            m_downloadingEventLog = true;
            StartLogMonitorWorker();
            return LogReturn(1, "Log download started from " + device.ToString());
        }

        /// <summary>The events of the last download, oldest first.</summary>
        public List<Protocol.Event> GetEventLog()
        {
            // Returns a snapshot taken under the lock, so the caller's list does not change as
            // later events arrive.
            lock (m_eventList)
                return new List<Protocol.Event>(m_eventList);
        }

        /// <summary>
        /// Worker behind both downloads. The device sends one block per HS_ACK_LAST_PACKET; a short block,
        /// the expected count or silence ends the transfer. e.Result is a LogDownloadResults.
        /// </summary>
        private void LogDownloadMonitor(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker bw = (BackgroundWorker)sender;
            // Read once at the start. Every exit path, including an exception, clears both flags
            // in the finally block.
            bool photos = m_downloadingPhotoLog;
            Protocol.DeviceType device = photos ? m_lastPhotoDevice : m_logTargetDevice;
            Protocol.PacketType dataType = photos ? Protocol.PacketType.PRO_PKT_TYPE_DOWNLOAD_IMAGES : Protocol.PacketType.PRO_PKT_TYPE_EVT_LOG_DATA;
            try
            {
                Protocol.Commands cmd;
                uint detail1 = 0, detail2 = 0;
                if (photos)
                {
                    cmd = Protocol.Commands.PRO_CMD_HS_DOWNLOAD_IMAGES;
                    detail1 = m_photoStartIndex;
                    detail2 = (uint)m_numImagesRequested;
                }
                else
                {
                    // The event count is read only from the handset. For the relay or camera, or
                    // when no status comes back, m_numEventsRequested stays 0, and only a short
                    // block can then end the transfer.
                    Protocol.HandsetStatus status = device == Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE ? GetHandsetStatus(true) : null;
                    m_numEventsRequested = status == null ? 0 : (int)status.numEvents;
                    // Each device kind has its own read command. Any device other than the relay
                    // or camera gets the handset command.
                    cmd = device == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE ? Protocol.Commands.PRO_REL_CMD_READ_EVENT_LOG_DATA_PKT
                        : device == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE ? Protocol.Commands.PRO_CAM_CMD_DOWNLOAD_EVENT_LOG_DATA
                        : Protocol.Commands.PRO_CMD_READ_EVENT_LOG_DATA_PKT;
                    // The expected event count travels as detail2, so it is 0 for the relay and
                    // camera.
                    detail2 = (uint)m_numEventsRequested;
                }

                // Armed before the request goes out, so a block that arrives at once is still
                // caught.
                m_pktMonitor.SetDesiredPacket(dataType, device);
                // If the request is refused, the worker ends with FAIL and sends no stop command.
                if (SendCommand(device, cmd, false, detail1, detail2, 0, true, true) <= 0)
                {
                    e.Result = (int)LogDownloadResults.FAIL;
                    return;
                }
                // The request gets up to 2 s to go out before the master packet follows.
                WaitForTxPacket(2000);
                SendMasterPacket(device, true);

                int packets = 0;
                while (true)
                {
                    // Cancellation is checked once per block. The device is told to stop sending
                    // before CANCEL is reported.
                    if (bw.CancellationPending)
                    {
                        SendCommand(device, Protocol.Commands.PRO_CMD_STOP_SENDING_EVENT_DATA, true, 0, 0, 0, false, true);
                        e.Result = (int)LogDownloadResults.CANCEL;
                        return;
                    }
                    // A block that has already arrived is taken at once; otherwise the worker
                    // waits up to LOG_PACKET_TIMEOUT_MS for one.
                    Protocol.GenericPkt pkt = CheckDesiredPacketRx(dataType) ? m_pktMonitor.RetrieveDesiredPacket(dataType) : null;
                    if (pkt == null)
                        pkt = m_pktMonitor.WaitForDesiredPacket(dataType, device, LOG_PACKET_TIMEOUT_MS);
                    if (pkt == null)
                    {
                        int got = photos ? m_numImageRx : m_numEventsRx;
                        // For example, silence after 40 of 100 events gives PARTIAL, while silence
                        // before any event gives FAIL.
                        e.Result = (int)(got > 0 ? LogDownloadResults.PARTIAL : LogDownloadResults.FAIL);
                        return;
                    }
                    // Number of blocks received so far. It is sent as detail1 of the ack, so the
                    // first ack carries 1.
                    packets++;
                    // Re-arm before the ack so the next block cannot slip past.
                    m_pktMonitor.SetDesiredPacket(dataType, device);
                    bool last;
                    if (photos)
                    {
                        Protocol.ImageData img = new Protocol.ImageData();
                        img.ParseBlock(ref pkt);
                        // The transfer ends on a block with totalPackets 0 or once the requested
                        // image count is reached. With 8 images requested and 3 received, progress
                        // is 3 * 100 / 8 = 37.
                        last = img.totalPackets == 0 || (m_numImagesRequested > 0 && m_numImageRx >= m_numImagesRequested);
                        bw.ReportProgress(m_numImagesRequested > 0 ? Math.Min(100, m_numImageRx * 100 / m_numImagesRequested) : 0);
                    }
                    else
                    {
                        Protocol.EventLogData data = new Protocol.EventLogData();
                        data.ParseBlock(ref pkt);
                        // A block holding fewer than EVENTS_PER_BLOCK events is taken as the last.
                        // When no count is known, progress stays 0 until the final 100.
                        last = data.numberOfEventsPopulated < Protocol.EventLogData.EVENTS_PER_BLOCK
                            || (m_numEventsRequested > 0 && m_numEventsRx >= m_numEventsRequested);
                        bw.ReportProgress(m_numEventsRequested > 0 ? Math.Min(100, m_numEventsRx * 100 / m_numEventsRequested) : 0);
                    }
                    if (last)
                    {
                        // The stop command is sent on success too, so the device leaves its
                        // sending state.
                        SendCommand(device, Protocol.Commands.PRO_CMD_STOP_SENDING_EVENT_DATA, true, 0, 0, 0, false, true);
                        bw.ReportProgress(100);
                        e.Result = (int)LogDownloadResults.SUCCESS;
                        return;
                    }
                    // The handset gets the handset ack. The relay and the camera both get the
                    // camera ack command.
                    SendCommand(device, device == Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE ? Protocol.Commands.PRO_CMD_HS_ACK_LAST_PACKET : Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET, true, (uint)packets, 0, 0, true, false);
                }
            }
            finally
            {
                // Runs on every exit, including an exception, so a later StartLogDownload or
                // StartPhotoDownload sees neither download as active.
                m_downloadingEventLog = false;
                m_downloadingPhotoLog = false;
            }
        }

        /// <summary>Clears the event log of a device; PRO_NULL_DEVICE means the handset (an MMU's sampler), allDevices adds the relay and camera.</summary>
        public int ClearLog(Protocol.DeviceType device, bool allDevices = false)
        {
            // Starts at 1, and each command sent can only lower it through Math.Min, so the worst
            // result is returned. For example, handset 1 and relay 0 give 0. If nothing is
            // connected, no command is sent and 1 is returned.
            int result = 1;
            if (device == Protocol.DeviceType.PRO_NULL_DEVICE)
                device = TestDevice;
            // The handset or sampler log is cleared only when that device is connected.
            if ((device == Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE || device == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE) && DeviceIsConnected(device))
                result = Math.Min(result, SendCommand(device, Protocol.Commands.PRO_CMD_CLEAR_EVENT_LOG_DATA));
            // The relay is cleared when asked for directly or through allDevices, provided
            // relayInfo shows it connected.
            if ((allDevices || device == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE) && relayInfo.isConnected)
                result = Math.Min(result, SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.Commands.PRO_REL_CMD_CLEAR_EVENT_LOG_DATA));
            // For the camera, its event images are cleared rather than a separate event log
            // command.
            if ((allDevices || device == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE) && cameraInfo.isConnected)
                result = Math.Min(result, SendCommand(Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, Protocol.Commands.PRO_CAM_CMD_CLEAR_EVENT_IMAGES));
            return LogReturn(result, "ClearLog " + device.ToString());
        }

        /// <summary>
        /// Sends an event for the device to store in its log, tagged with the source mask. With confirm the
        /// device's ack is awaited.
        /// </summary>
        public int InjectEvent(Protocol.DeviceType device, EventDeviceMask mask, DateTime time, Protocol.Events evt, ushort details = 0, uint referenceNumber = 0, bool confirm = false)
        {
            Protocol.EventPacket ep = new Protocol.EventPacket();
            // The event's time is taken from the given DateTime.
            ep.newEvent.dateTime = ep.newEvent.dateTime.FromSystemDateTime(time);
            ep.newEvent.referenceNumber = referenceNumber;
            // The source mask bits are ORed into the event id.
            ep.newEvent.eventId = (Protocol.Events)((ushort)evt | (ushort)mask);
            ep.newEvent.details = details;
            // The CRC covers the fields set above, so it must be computed after all of them.
            ep.newEvent.crc = ep.newEvent.CalculateCrc();

            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_NEW_EVENT;
            pkt.pktPreamble.blockLength = ep.BlockSize();
            pkt.block = ep.ToByteArray();
            // Sent as a raw packet without the command path.
            SendPacket(ref pkt, false);
            // Returns -1 if the packet does not go out within 2 s.
            if (!WaitForTxPacket(2000))
                return LogReturn(-1, "InjectEvent: packet not sent");
            // With confirm, a missing command packet reply within 2 s gives 0. The success path
            // returns 1 without logging.
            if (confirm && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, device, 2000))
                return LogReturn(0, "InjectEvent: no ack for " + evt.ToString());
            return 1;
        }
        #endregion

        #region Photos
        /// <summary>
        /// Starts the download of stored photos (numImages 0 = all from startIndex). The end is reported
        /// through LogDownloadResult; GetPhotos then holds the images. Returns 1 when started.
        /// </summary>
        public byte StartPhotoDownload(Protocol.DeviceType device, ushort startIndex, int numImages, bool ackEachPacket)
        {
            // Unlike StartLogDownload, both a missing device and a busy worker return 0 here.
            if (!DeviceIsConnected(device) || (bwLogDownloadMonitor != null && bwLogDownloadMonitor.IsBusy))
                return 0;
            m_imageList.Clear();
            m_numImageRx = 0;
            m_imagePktCount = 0;
            m_numImageBytes = 0;
            // With no image in progress, the next packet starts a new image even if its number is
            // not 0.
            m_tempImage = null;
            m_photoStartIndex = startIndex;
            m_numImagesRequested = numImages;
            m_ackEachPacket = ackEachPacket;
            m_lastPhotoDevice = device;
            m_downloadingEventLog = false;
            m_downloadingPhotoLog = true;
            StartLogMonitorWorker();
            return 1;
        }

        /// <summary>
        /// Returns a copy of the image list, so later downloads do not change the caller's list.
        /// </summary>
        public List<Image250> GetPhotos()
        {
            return new List<Image250>(m_imageList);
        }

        /// <summary>Adds one image data packet; the packet numbered totalPackets - 1 completes the image.</summary>
        private void AddImagePacket(ref Protocol.GenericPkt pkt)
        {
            Protocol.ImageData data = new Protocol.ImageData();
            data.ParseBlock(ref pkt);
            // Packets that report totalPackets 0 carry no image and are ignored.
            if (data.totalPackets == 0)
                return;
            // A packet numbered 0 always starts a new image, dropping any unfinished one. The
            // buffer is sized for every packet at full size: for example, 5 packets give 5 *
            // IMAGE_DATA_SIZE bytes.
            if (data.packetNumber == 0 || m_tempImage == null)
            {
                m_tempImage = new Image250(data.totalPackets * Protocol.ImageData.IMAGE_DATA_SIZE);
                m_numImageBytes = 0;
            }
            // Data is appended at m_numImageBytes rather than placed by packetNumber, so packets
            // must arrive in order.
            Buffer.BlockCopy(data.imageData, 0, m_tempImage.imageData, m_numImageBytes, data.dataCount);
            m_numImageBytes += data.dataCount;
            m_imagePktCount++;
            // For example, with totalPackets 3 the packet numbered 2 completes the image. The
            // buffer is then trimmed to the bytes actually received, its metadata is parsed, and
            // the image is added to the list.
            if (data.packetNumber + 1 == data.totalPackets)
            {
                byte[] bytes = m_tempImage.imageData;
                Array.Resize(ref bytes, m_numImageBytes);
                m_tempImage.imageData = bytes;
                m_tempImage.ParseMetaData(m_numImageBytes);
                m_imageList.Add(m_tempImage);
                m_tempImage = null;
                m_numImageRx++;
            }
        }

        public int HandsetClearPhotos()
        {
            // Sent to the handset, using the same command that ClearLog sends to the camera.
            return SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CAM_CMD_CLEAR_EVENT_IMAGES);
        }
        #endregion

        #region Calibration and tests
        /// <summary>
        /// Runs a calibration, stability, confirmation, simulator or human test on the handset (or PAMv3
        /// sampler) on its own thread: CalTimeUntilTest while it warms up, CalBlowGas when it waits for the
        /// blow, CalBlowComplete with the blow and analysis, then CalibrationComplete.
        /// </summary>
        public int StartCalibration(TestType testType, AlcoholType alcoholType)
        {
            // Either a connected handset or a connected PAMv3 sampler is enough to start.
            if (!handsetInfo.isConnected && !pamV3SamplerInfo.isConnected)
                return LogReturn(-1, "Calibration: no handset connected");
            // Only one test thread runs at a time; -3 while it is alive.
            if (m_thrdCalibration != null && m_thrdCalibration.IsAlive)
                return LogReturn(-3, "Calibration already running");
            m_testTypeCurrentTest = testType;
            m_alcTypeCurrentTest = alcoholType;
            // Reset before the thread starts, so a StopCalibration from an earlier run does not
            // cancel this one.
            m_cancelCalibration = false;
            m_thrdCalibration = new Thread(CalibrationThread);
            m_thrdCalibration.Name = "Calibration Thread";
            // A background thread, so an unfinished test does not keep the process alive.
            m_thrdCalibration.IsBackground = true;
            m_thrdCalibration.Start();
            return LogReturn(1, "Calibration started: " + testType.ToString() + " " + alcoholType.ToString());
        }

        public void StopCalibration()
        {
            m_cancelCalibration = true;
        }

        public int StartHumanAlcoholTest()
        {
            return StartCalibration(TestType.HUMAN, AlcoholType.WET_BATH);
        }

        /// <summary>
        /// The PAMv3 sampler is preferred whenever it is connected, and the handset is used
        /// otherwise. Most test and setting commands in this class go through this choice.
        /// </summary>
        private Protocol.DeviceType TestDevice
        {
            get { return pamV3SamplerInfo.isConnected ? Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE : Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE; }
        }

        private void CalibrationThread()
        {
            // The device is fixed when the thread starts, even if connections change later.
            Protocol.DeviceType device = TestDevice;
            Protocol.Commands cmd;
            switch (m_testTypeCurrentTest)
            {
                case TestType.CALIBRATION: cmd = Protocol.Commands.PRO_CMD_DO_WET_BATH_CALIBRATION; break;
                case TestType.CONFIRMATION: cmd = Protocol.Commands.PRO_CMD_VALIDATE_CALIBRATION; break;
                case TestType.HUMAN: cmd = Protocol.Commands.PRO_CMD_DO_HUMAN_ALCOHOL_TEST; break;
                // Any other test type sends the wet bath simulator test command.
                default: cmd = Protocol.Commands.PRO_CMD_DO_WET_BATH_SIMULATOR_TEST; break;
            }
            // The alcohol type goes as detail1. If the start command fails, CalibrationComplete
            // reports FAIL and no CalBlowComplete is raised.
            if (SendCommand(device, cmd, false, (uint)m_alcTypeCurrentTest) <= 0)
            {
                OnCalibrationComplete(new CalibrationCompleteArgs(CalibrationResults.FAIL));
                return;
            }

            bool blowRequested = false;
            bool blown = false;
            Stopwatch sw = Stopwatch.StartNew();
            while (true)
            {
                // Cancellation, the 15-minute limit and a disconnect all end the run as CANCELLED,
                // without reading blow results.
                if (m_cancelCalibration || sw.ElapsedMilliseconds > CAL_TIMEOUT_MS || !DeviceIsConnected(device))
                {
                    OnCalibrationComplete(new CalibrationCompleteArgs(CalibrationResults.CANCELLED));
                    return;
                }
                // The status is read once per poll. When it is null, nothing else is checked this
                // round and the loop sleeps and tries again.
                Protocol.HandsetStatus status = device == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE ? GetPamv3SamplerStatus(true) : GetHandsetStatus(true);
                if (status != null)
                {
                    // Checks run in a fixed order: abort first, then waiting for a blow, then
                    // blowing, then still testing (countdown), then done.
                    if (HandsetAborted())
                    {
                        FinishCalibration(status, true);
                        return;
                    }
                    if (HandsetWaitingForBlow())
                    {
                        // CalBlowGas is raised once per run, the first time the device waits for a
                        // blow.
                        if (!blowRequested)
                        {
                            blowRequested = true;
                            // Firmware that can drive the dry gas valve is told to; otherwise the
                            // operator (or the caller's gas controller) has to blow.
                            bool manual = !(m_alcTypeCurrentTest == AlcoholType.DRY_GAS && GetDeviceVersion(device) >= MIN_HS_VER_COMMAND_GAS);
                            if (!manual)
                                SendCommand(device, Protocol.Commands.PRO_CMD_BLOW_DRY_GAS);
                            OnCalBlowGas(new CalBlowDryGasArgs(manual));
                        }
                    }
                    else if (HandsetIsBlowing())
                    {
                        blown = true;
                    }
                    else if (!HandsetDoneTesting())
                    {
                        // Reports the seconds left before the blow while the device is still
                        // testing.
                        OnCalTimeUntilTest(new CalTimeUntilTestArgs((uint)HandsetTimeUntilBlow()));
                    }
                    else if (blowRequested || blown || status.calFinished || status.testFinished)
                    {
                        FinishCalibration(status, false);
                        return;
                    }
                }
                Thread.Sleep(CAL_POLL_MS);
            }
        }

        private void FinishCalibration(Protocol.HandsetStatus status, bool aborted)
        {
            // A missing blow or analysis packet is replaced by an empty one, so CalBlowComplete is
            // raised on every finish.
            Protocol.Blow blow = GetBlowInfo() ?? new Protocol.Blow();
            Protocol.FcAnalysis fc = GetFcAnalysisInfo() ?? new Protocol.FcAnalysis();
            Protocol.Events last = status.lastEventLogged;
            OnCalBlowComplete(new CalBlowCompleteArgs(blow, fc, status.fcGainSetting, aborted, last));

            // The run fails if it was aborted or the last logged event is one of the five
            // calibration failure events. Any other last event counts as success.
            bool failed = aborted
                || last == Protocol.Events.EVENT_HS_FAILED_CALIBRATION_BLOCK
                || last == Protocol.Events.EVENT_HS_FAILED_CALIBRATION_FC
                || last == Protocol.Events.EVENT_HS_FAILED_WARM_CALIBRATION
                || last == Protocol.Events.EVENT_HS_FAILED_HOT_CALIBRATION
                || last == Protocol.Events.EVENT_HS_FAILED_COLD_CALIBRATION;
            CalibrationCompleteArgs args = new CalibrationCompleteArgs(failed ? CalibrationResults.FAIL : CalibrationResults.SUCCESS);
            // The BRAC from the analysis is passed along whatever the test type. It is the empty
            // analysis's value when none was read.
            args.confirmationBrac = fc.bracFloat;
            OnCalibrationComplete(args);
        }

        public Protocol.Blow GetBlowInfo()
        {
            // Returns null when the read command or its reply fails; otherwise it returns the
            // m_Blow field.
            if (GetCommandedPacket(TestDevice, Protocol.Commands.PRO_CMD_READ_BLOW_PKT, Protocol.PacketType.PRO_PKT_TYPE_BLOW) <= 0)
                return null;
            return m_Blow;
        }

        public Protocol.FcAnalysis GetFcAnalysisInfo()
        {
            if (GetCommandedPacket(TestDevice, Protocol.Commands.PRO_CMD_READ_FC_ANALYSIS_PACKET, Protocol.PacketType.PRO_PKT_TYPE_FC_ANALYSIS) <= 0)
                return null;
            return m_FcAnalysis;
        }

        public Protocol.Calibration GetCalibrationInfo()
        {
            // Reads from TestDevice, so it reads the sampler's calibration whenever a sampler is
            // connected.
            if (GetCommandedPacket(TestDevice, Protocol.Commands.PRO_CMD_READ_CALIBRATION_PKT, Protocol.PacketType.PRO_PKT_TYPE_HANDSET_CALIBRATION) <= 0)
                return null;
            return new Protocol.Calibration(m_Calibration);
        }

        public int ZapCalibrationInfo()
        {
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_ZAP_CALIBRATION_PKT);
        }

        public int StartWarmup()
        {
            // Devices below MIN_VER_HS_WARMUP_COMMAND get -2, and the command is not sent.
            if (GetDeviceVersion(TestDevice) < MIN_VER_HS_WARMUP_COMMAND)
                return LogReturn(-2, "Handset version does not support the warmup command");
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_BEGIN_WARMUP);
        }
        #endregion

        #region Firmware
        /// <summary>
        /// Starts an application firmware upload: the image header must name the target, the application is
        /// told to erase itself and its bootloader then takes the blocks. Returns 1 when started; -1 unknown
        /// device, -2 image not for it, -3 busy, -4 erase refused.
        /// </summary>
        public int StartFirmwareUpload(Protocol.DeviceType device, ref byte[] binaryImage, bool overrideFileCheck = false)
        {
            string name;
            // Each application maps to its bootloader device, which receives the blocks, and to a
            // default start address. The RTU takes the camera's A address, and the sampler takes
            // the handset's.
            switch (device)
            {
                case Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE: name = "Handset"; m_fwUpdateDevice = Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE; m_binaryStartAddress = HANDSET_START_APPLICATION; break;
                case Protocol.DeviceType.PRO_FC250_RELAY_DEVICE: name = "Relay"; m_fwUpdateDevice = Protocol.DeviceType.PRO_RELAY_BOOTLOADER_DEVICE; m_binaryStartAddress = RELAY_START_APPLICATION_A; break;
                case Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE: name = "Camera"; m_fwUpdateDevice = Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE; m_binaryStartAddress = CAMERA_START_APPLICATION_A; break;
                case Protocol.DeviceType.PRO_FC250_RTU_DEVICE: name = "RTU"; m_fwUpdateDevice = Protocol.DeviceType.PRO_RTU_BOOTLOADER_DEVICE; m_binaryStartAddress = CAMERA_START_APPLICATION_A; break;
                case Protocol.DeviceType.PRO_MMU_BASE_DEVICE: name = "PAMv3 Controller"; m_fwUpdateDevice = Protocol.DeviceType.PRO_MMU_BOOTLOADER_DEVICE; m_binaryStartAddress = MMU_START_APPLICATION_A; break;
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE: name = "PAMv3 Sampler"; m_fwUpdateDevice = Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE; m_binaryStartAddress = HANDSET_START_APPLICATION; break;
                default: return LogReturn(-1, "Invalid device for firmware upload: " + device.ToString());
            }
            // Unless overridden, the image must contain one of two header texts that include the
            // part's name. Otherwise -2 is returned before anything is erased.
            if (!overrideFileCheck && !SearchBinaryHeader(ref binaryImage, "***** GARNOREN FC250 " + name) && !SearchBinaryHeader(ref binaryImage, "***** GARNOREN " + name))
                return LogReturn(-2, "Failed to confirm firmware is for " + device.ToString());
            // Images that name their own slot ("Address 0x...") go there.
            foreach (uint address in new[] { RELAY_START_APPLICATION_B, CAMERA_START_APPLICATION_B, MMU_START_APPLICATION_B })
                if (SearchBinaryHeader(ref binaryImage, "Address 0x" + address.ToString("X8")))
                    m_binaryStartAddress = address;
            // The busy check comes before the erase, so a running update is not disturbed.
            if (bwFwUpdate != null && bwFwUpdate.IsBusy)
                return -3;
            // Only a negative result stops the upload; a result of 0 still goes ahead.
            if (0 > SendCommand(device, Protocol.Commands.PRO_CMD_ERASE_APPLICATION, true, 0, 0, 0, false, true))
                return -4;
            // The update works on its own copy, so later changes to the caller's array do not
            // reach the upload.
            m_binaryImage = (byte[])binaryImage.Clone();
            StartFwUpdateWorker();
            // Mastering is started here only when neither a relay nor a PAMv3 controller is
            // connected.
            if (relayInfo.isConnected == false && pamV3ControllerInfo.isConnected == false)
                StartMastering();
            return LogReturn(1, "Firmware update started. Target " + device.ToString());
        }

        #endregion

        #region Factory block
        /// <summary>
        /// Writes the factory block (the part's serial number) of a handset, relay or camera and reads it back;
        /// the link's DeviceInfo for the part takes the new serial at once. 1 when written, below 1 when not.
        /// </summary>
        public int SetFactorySerial(Protocol.DeviceType device, uint serial)
        {
            Protocol.Commands readCmd;
            // Only the handset, relay and camera have a factory read command. Any other device
            // returns 0 without sending.
            switch (device)
            {
                case Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE: readCmd = Protocol.Commands.PRO_CMD_READ_FACTORY_PKT; break;
                case Protocol.DeviceType.PRO_FC250_RELAY_DEVICE: readCmd = Protocol.Commands.PRO_REL_CMD_READ_FACTORY_PKT; break;
                case Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE: readCmd = Protocol.Commands.PRO_CAM_CMD_READ_FACTORY_PKT; break;
                default: return LogReturn(0, "SetFactorySerial: no factory block on " + device);
            }
            // No info or no connection gives 0 before any packet is built.
            DeviceInfo info = InfoOf(device);
            if (info == null || !info.isConnected)
                return LogReturn(0, "SetFactorySerial: " + device + " not connected");
            Protocol.Factory factory = new Protocol.Factory();
            factory.serialNumber = serial;
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_FACTORY;
            pkt.pktPreamble.blockLength = factory.BlockSize();
            pkt.block = factory.ToByteArray();
            // The block is written, then read back with readCmd to confirm it. Failure gives -1.
            if (SendAndConfirmPacket(device, ref pkt, readCmd, Protocol.PacketType.PRO_PKT_TYPE_FACTORY) <= 0)
                return LogReturn(-1, "Failed to set the factory serial of " + device);
            // The local serial changes only after the device confirms the write. It is stored as
            // an int.
            info.serial = (int)serial;
            return LogReturn(1, "Factory serial of " + device + " set to " + serial);
        }
        #endregion

        #region Engineering and service settings
        public int SetHandsetEngineering(ref Protocol.Engineering engineering, bool verify = true)
        {
            Protocol.DeviceType device = TestDevice;
            byte layout = 0;
            ushort length = 0;
            // Layout and length come from the device version.
            VersionToLayoutLength(Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING, GetDeviceVersion(device), ref layout, ref length);
            // Layout 0 means the version gave no layout. The current engineering is then read from
            // the device and its preamble reused; if that read fails, 0 is returned.
            if (layout == 0)
            {
                Protocol.Engineering current = GetHandsetEngineering();
                if (current == null)
                    return 0;
                layout = current.preamble.layout;
                length = current.preamble.length;
            }
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING;
            // The block length comes from the layout length rather than from the size of the
            // serialized block.
            pkt.pktPreamble.blockLength = length;
            // The caller's engineering gets the layout and length written into its preamble.
            engineering.preamble.layout = layout;
            engineering.preamble.length = length;
            pkt.block = engineering.ToByteArray();
            // With verify, the block is read back to confirm the write. Without it, success only
            // means the packet was sent within 2 s.
            if (verify)
            {
                if (SendAndConfirmPacket(device, ref pkt, Protocol.Commands.PRO_CMD_READ_HANDSET_ENGINEERING_PKT, Protocol.PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING) > 0)
                    return LogReturn(1, "Engineering set");
                return LogReturn(-1, "Failed to set engineering");
            }
            SendPacket(ref pkt, false);
            return WaitForTxPacket(2000) ? 1 : LogReturn(-1, "Failed to send engineering");
        }

        /// <summary>Writes the factory engineering defaults; engineering comes back holding them.</summary>
        public int SetDefaultEngineering(ref Protocol.Engineering engineering)
        {
            // The caller's object is replaced, so after the call it holds the values that were
            // written.
            engineering = new Protocol.Engineering();
            return SetHandsetEngineering(ref engineering);
        }

        /// <summary>
        /// Puts the unit in service settings (cell heater limit, test interval, full response capture and
        /// minimum calibration peak) after keeping the engineering in force, which ClearServiceVariables restores.
        /// </summary>
        public int SetServiceVariables(uint heaterLimitSec, uint testIntervalSec, bool fullResponseCapture, float minimumPeak, bool pamV3Sampler)
        {
            Protocol.Engineering eng = GetHandsetEngineering();
            if (eng == null)
                return LogReturn(0, "SetServiceVariables: no engineering read");
            // The engineering is kept only on the first call. Repeated calls therefore still
            // restore the settings from before service mode.
            if (!m_ServiceVarsSet)
                m_PreServiceEngineering = new Protocol.Engineering(eng);
            eng.cellHeaterLimitSec = heaterLimitSec;
            eng.testIntervalSec = testIntervalSec;
            eng.fullResponseCapture = fullResponseCapture;
            // The float is cut to a whole number: 12.7 becomes 12.
            eng.minimumPeakCal = (uint)minimumPeak;
            int result = SetHandsetEngineering(ref eng);
            // The flag is set only when the write succeeds. pamV3Sampler changes only the log
            // text; the target is always TestDevice.
            if (result > 0)
                m_ServiceVarsSet = true;
            return LogReturn(result, "SetServiceVariables" + (pamV3Sampler ? " (sampler)" : ""));
        }

        /// <summary>Restores the engineering kept by SetServiceVariables; 1 when there is nothing to restore.</summary>
        public int ClearServiceVariables()
        {
            // Nothing kept means nothing to undo, so 1 is returned without sending.
            if (!m_ServiceVarsSet || m_PreServiceEngineering == null)
                return 1;
            Protocol.Engineering eng = new Protocol.Engineering(m_PreServiceEngineering);
            int result = SetHandsetEngineering(ref eng);
            if (result > 0)
            {
                // The kept engineering is dropped only after a successful write, so a failed
                // restore can be tried again.
                m_ServiceVarsSet = false;
                m_PreServiceEngineering = null;
            }
            return LogReturn(result, "ClearServiceVariables");
        }
        #endregion

        #region Single commands
        public int HandsetPlayTune(Protocol.HandsetTunes tune)
        {
            // The tune number goes as detail1.
            return SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_PLAY_TUNE, false, (uint)tune);
        }

        public int PlayRelayTone()
        {
            return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.Commands.PRO_REL_CMD_START_SOUND);
        }

        public int L250PlayTone(uint frequency, uint duration, uint count, Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            // Frequency, duration and count go as the three detail values, in that order.
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_PLAY_TONE, false, frequency, duration, count);
        }

        public int L250PlayWave(Protocol.CameraAudioPhrases phrase, Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_PLAY_PHRASE, false, (uint)phrase);
        }

        public int SetRtuLed(CameraLedType led, bool on, Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_RTU_DEVICE)
        {
            // The LED goes as detail1 and its state as detail2: 1 for on, 0 for off.
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_SET_LED, false, (uint)led, on ? 1u : 0u);
        }

        public int RtuRunClst(Protocol.CameraClst test, Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_RTU_DEVICE)
        {
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_BEGIN_CLST, false, (uint)test);
        }

        /// <summary>Camera power comes from the relay when there is one, else from the handset.</summary>
        public int CameraPowerOn()
        {
            // The relay is used whenever it is connected; otherwise the handset command is sent.
            if (relayInfo.isConnected)
                return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.Commands.PRO_REL_CMD_CAMERA_POWER, false, 1);
            return SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CAM_CMD_POWER, false, 1);
        }

        public int CycleHandsetCameraPower()
        {
            // The result of the power-off command is ignored. After 2 s the power-on result is
            // returned.
            SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CAM_CMD_POWER, false, 0);
            Thread.Sleep(2000);
            return SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CAM_CMD_POWER, false, 1);
        }

        /// <summary>Runs one of the handset's built-in tests (display, keypad ...) with its detail value.</summary>
        public int HandsetClst(uint test, int detail)
        {
            // detail is cast to uint, so a negative value wraps: -1 becomes 0xFFFFFFFF.
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_DO_CLST_FUNCTION, false, test, (uint)detail);
        }

        /// <summary>Clears the grace periods the handset (or sampler) is running.</summary>
        public int ResetGracePeriods()
        {
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_RESET_GRACE_PERIODS);
        }

        /// <summary>Opens the dry gas valve of the handset (or sampler).</summary>
        public int ReleaseDryGas()
        {
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_BLOW_DRY_GAS);
        }

        /// <summary>Ends the relay's test mode that driving its outputs by hand starts.</summary>
        public int ClearRelayTestTimer()
        {
            return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.Commands.PRO_REL_CMD_CLEAR_TEST_MODE_TIMER);
        }

        public int ClearHandsetFailures()
        {
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_CLR_FAILED);
        }

        /// <summary>Puts the handset (or sampler) to sleep.</summary>
        public int PowerDown()
        {
            return SendCommand(TestDevice, Protocol.Commands.PRO_CMD_SLEEP);
        }

        public int ClearLastKnownDevices()
        {
            return SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_CLEAR_LAST_KNOWN_DEVICES);
        }

        /// <summary>Closes or opens one of the relay's outputs: starter, horn or lights.</summary>
        public int SetStarterRelay(bool close)
        {
            // Closing or opening the starter relay are two separate commands; close picks which
            // one is sent.
            return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, close ? Protocol.Commands.PRO_REL_CMD_CLOSE_STARTER_RELAY : Protocol.Commands.PRO_REL_CMD_OPEN_STARTER_RELAY);
        }

        public int SetHornRelay(bool close)
        {
            return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, close ? Protocol.Commands.PRO_REL_CMD_CLOSE_HORN_RELAY : Protocol.Commands.PRO_REL_CMD_OPEN_HORN_RELAY);
        }

        public int SetLightRelay(bool close)
        {
            return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, close ? Protocol.Commands.PRO_REL_CMD_CLOSE_LIGHT_RELAY : Protocol.Commands.PRO_REL_CMD_OPEN_LIGHT_RELAY);
        }

        public int SetHybridRelay(bool close)
        {
            return SendCommand(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, close ? Protocol.Commands.PRO_REL_CMD_CLOSE_HYBRID_RELAY : Protocol.Commands.PRO_REL_CMD_OPEN_HYBRID_RELAY);
        }

        /// <summary>Camera commands: take a photo, keep the last one as the client's image, drop the client image.</summary>
        public int CameraAcquireImage(Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_ACQUIRE_IMAGE);
        }

        public int CameraStoreClientImage(Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_STORE_CLIENT_IMAGE);
        }

        public int CameraClearClientImage(Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_CLEAR_CLIENT_IMAGE);
        }

        /// <summary>Sets the server port of a wireless unit, and starts its server session.</summary>
        public int WdmsSetPort(ushort port, Protocol.DeviceType device = Protocol.DeviceType.PRO_MMU_BASE_DEVICE)
        {
            // The port goes as detail1. The default target is the MMU base device.
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_WDMS_SET_PORT, false, port);
        }

        public int WdmsStart(Protocol.DeviceType device = Protocol.DeviceType.PRO_MMU_BASE_DEVICE)
        {
            return SendCommand(device, Protocol.Commands.PRO_CAM_CMD_START_WDMS_CLIENT);
        }

        public Protocol.ServiceProvider GetServiceProvider()
        {
            // Returns null when the read fails; otherwise a Protocol.ServiceProvider built from
            // the stored packet.
            if (GetCommandedPacket(TestDevice, Protocol.Commands.PRO_CMD_READ_SERVICE_PROVIDER_PKT, Protocol.PacketType.PRO_PKT_TYPE_SERVICE_PROVIDER) <= 0)
                return null;
            return new Protocol.ServiceProvider(m_ServiceProvider);
        }

        /// <summary>Writes the service provider block and reads it back to confirm.</summary>
        public int SetServiceProvider(ref Protocol.ServiceProvider provider)
        {
            Protocol.DeviceType device = TestDevice;
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_SERVICE_PROVIDER;
            pkt.block = provider.ToByteArray();
            // Unlike the engineering write, the block length is taken from the serialized bytes.
            pkt.pktPreamble.blockLength = (ushort)pkt.block.Length;
            // The block is read back with the service provider read command, and that result is
            // returned.
            return SendAndConfirmPacket(device, ref pkt, Protocol.Commands.PRO_CMD_READ_SERVICE_PROVIDER_PKT, Protocol.PacketType.PRO_PKT_TYPE_SERVICE_PROVIDER);
        }

        public int StartPamV2OptionsTransfer()
        {
            // Always sent to the handset, even when a sampler is connected.
            return SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_START_BT_OPT_TRANSFER);
        }
        #endregion
    }
}
