/*
 * Builds, queues and confirms packets sent from the PC over an FTDI serial link, and starts
 * bootloader, remote firmware and wave file uploads. Each public Start method checks the target
 * and the image, copies the data into a field and starts a background worker, whose progress the
 * matching Get Progress method returns. Outgoing packets all pass through SendPacket, which fills
 * the preamble and either writes at once or queues into m_outBoundPackets. SendCommand wraps a
 * command packet and, under m_commandLock, waits for its ack. The request helpers combine
 * SendCommand, SendMasterPacket and m_pktMonitor waits with small retry counts, and Connect must
 * succeed before any of this is useful.
 */
using System;
using System.Linq;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Threading;
using System.Diagnostics;
using System.IO;
using FTD2XX_NET;
using System.Security.Cryptography.X509Certificates;
namespace L250_DLL
{
    public partial class L250
    {
        /// <summary>
        /// Accepts six device types, and each maps to its header marker, the bootloader application
        /// type to command, a flash start address and the DeviceInfo record to check. Returns -1
        /// for any other type, -2 when the image doesn't match, -3 when an upload worker is busy,
        /// -5 when the record doesn't report boot update support, -4 when the erase is rejected,
        /// and 1 once the worker starts. With overrideFileCheck true the image content is not
        /// checked at all.
        /// </summary>
        public int StartBootloaderUpload(Protocol.DeviceType device, ref byte[] binaryImage, bool overrideFileCheck = false)
        {
            string binCheck = "";
            DeviceInfo Info = new DeviceInfo();
            if (device == Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 Handset Bootloader";
                // m_bootUpdateDevice and m_bootBinaryStartAddress are written here, before any of
                // the checks below, so a call that is later refused still overwrites them.
                m_bootUpdateDevice = Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_APPLICATION_DEVICE;
                m_bootBinaryStartAddress = 0;
                Info = handsetInfo;
            }
            else if (device == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 Relay Bootloader";
                m_bootUpdateDevice = Protocol.DeviceType.PRO_RELAY_BOOTLOADER_APPLICATION_DEVICE;
                m_bootBinaryStartAddress = 0;
                Info = relayInfo;
            }
            else if (device == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 Camera Bootloader";
                m_bootUpdateDevice = Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_APPLICATION_DEVICE;
                m_bootBinaryStartAddress = 0x08000000;
                Info = cameraInfo;
            }
            else if (device == Protocol.DeviceType.PRO_FC250_RTU_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 RTU Bootloader";
                m_bootUpdateDevice = Protocol.DeviceType.PRO_RTU_BOOTLOADER_APPLICATION_DEVICE;
                m_bootBinaryStartAddress = 0x08000000;
                Info = rtuInfo;
            }
            else if (device == Protocol.DeviceType.PRO_MMU_BASE_DEVICE)
            {
                binCheck = "***** GARNOREN PAMv3 Controller Bootloader";
                m_bootUpdateDevice = Protocol.DeviceType.PRO_MMU_BOOTLOADER_APPLICATION_DEVICE;
                m_bootBinaryStartAddress = 0x08000000;
                Info = pamV3ControllerInfo;
            }
            else if (device == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE)
            {
                binCheck = "***** GARNOREN PAMv3 Sampler Bootloader";
                m_bootUpdateDevice = Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_APPLICATION_DEVICE;
                m_bootBinaryStartAddress = 0;
                Info = pamV3SamplerInfo;
            }
            else
            {
                return -1;   //invalid device
            }
            // Looks for the full marker first. If it is missing, each nested test below passes
            // through unless m_bootUpdateDevice is that line's bootloader type and its short
            // legacy keyword is found, so only the keyword for the selected target can accept the
            // image. Example: a relay image that holds "Relay" but not the full marker stops at
            // the second test and the upload goes on.
            if (!SearchBinaryHeader(ref binaryImage, binCheck))
            {
                if (overrideFileCheck == false) //Override to allow non garnoren looking key words
                {
                    //Search for legacy FC250 info
                    if (m_bootUpdateDevice != Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_APPLICATION_DEVICE || !SearchBinaryHeader(ref binaryImage, "Handset"))
                        if (m_bootUpdateDevice != Protocol.DeviceType.PRO_RELAY_BOOTLOADER_APPLICATION_DEVICE || !SearchBinaryHeader(ref binaryImage, "Relay"))
                            if (m_bootUpdateDevice != Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_APPLICATION_DEVICE || !SearchBinaryHeader(ref binaryImage, "Camera"))
                                if (m_bootUpdateDevice != Protocol.DeviceType.PRO_RTU_BOOTLOADER_APPLICATION_DEVICE || !SearchBinaryHeader(ref binaryImage, "RTU"))
                                    if (m_bootUpdateDevice != Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_APPLICATION_DEVICE || !SearchBinaryHeader(ref binaryImage, "PAMv3 Sampler"))
                                        if (m_bootUpdateDevice != Protocol.DeviceType.PRO_MMU_BOOTLOADER_APPLICATION_DEVICE || !SearchBinaryHeader(ref binaryImage, "PAMv3 Controller"))
                                            return LogReturn(-2, "Failed to confirm bootloader is for target device.");
                    
                }
            }
            // Only one boot update may run at a time. A worker object that exists but has finished
            // doesn't block a new start.
            if (bwBootUpdate != null)
                if (bwBootUpdate.IsBusy)
                    return -3; //Already running
            
            // The selected target's own DeviceInfo record must report boot update support.
            if (!Info.isBootUpdater)
                return -5;

            // The erase is sent immediately, without asserting the bus, and its ack is awaited,
            // all before the image is stored or the worker started. Only a negative result (an ack
            // naming another command) aborts with -4; a 0 result from an ack timeout lets the
            // upload go on.
            if (0 > SendCommand(device, Protocol.Commands.PRO_CMD_ERASE_APPLICATION, true, 0, 0, 0, false, true))
                return -4;

            // ToArray gives the worker its own copy, so later changes to the caller's array don't
            // reach the upload.
            m_bootBinaryImage = binaryImage.ToArray();
            StartBootUpdateWorker();
            if (relayInfo.isConnected == false && pamV3ControllerInfo.isConnected == false)
                StartMastering();

            Log(LogLevel.DEBUG, "Bootloader update started. Target " + device.ToString());
            return 1;
        }
        /// <summary>
        /// Returns the last value stored in m_bootUpdateProgress, with no locking and no reset
        /// between uploads.
        /// </summary>
        public int GetBootUploadProgress()
        {
            return m_bootUpdateProgress;
        }


        /// <summary>
        /// Sends a firmware image through the handset to a relay, camera or RTU. Returns -1 for any
        /// other type or a header mismatch (unless overrideFileCheck is set), -4 when no known
        /// application address string is found, -2 when the handset is absent, in bootloader mode
        /// or below version 1070, and 1 once the worker starts. The address search still runs when
        /// overrideFileCheck is true.
        /// </summary>
        public int StartRemoteFirmwareUpload(Protocol.DeviceType remoteDevice, ref byte[] binaryImage, bool overrideFileCheck = false)
        {
            string binCheck = "";
            DeviceInfo Info = new DeviceInfo();
            // uint.MaxValue marks "no address found" and is tested once the address search is
            // done.
            m_remoteBinaryStartAddress = uint.MaxValue;
            if (remoteDevice == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 Relay";
                m_remoteFwUploadDevice = Protocol.DeviceType.PRO_FC250_RELAY_DEVICE;
                Info = relayInfo;
            }
            else if (remoteDevice == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 Camera";
                m_remoteFwUploadDevice = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE;
                Info = cameraInfo;
            }
            else if (remoteDevice == Protocol.DeviceType.PRO_FC250_RTU_DEVICE)
            {
                binCheck = "***** GARNOREN FC250 RTU";
                m_remoteFwUploadDevice = Protocol.DeviceType.PRO_FC250_RTU_DEVICE;
                Info = rtuInfo;
            }
            else
            {
                return LogReturn(-1, "Invalid device specified for remote FW: " + remoteDevice.ToString());   //invalid device
            }

            if (!SearchBinaryHeader(ref binaryImage, binCheck))
            {
                if (overrideFileCheck == false) //Override to allow non garnoren looking key words
                {
                    return LogReturn(-1, "Failed to verify binary data is for remote device: " + remoteDevice.ToString());
                }
            }
            // The image must name its load address as text: "Address 0x" followed by the address
            // as eight upper-case hex digits, so 0x00010000 gives "Address 0x00010000". The A
            // address is tried before the B one, so an image that holds both strings takes A.
            if (m_remoteFwUploadDevice == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE)
            {
                if (SearchBinaryHeader(ref binaryImage, "Address 0x" + 0x00010000u.ToString("X8")))
                    m_remoteBinaryStartAddress = 0x00010000u;
                else if (SearchBinaryHeader(ref binaryImage, "Address 0x" + RELAY_START_APPLICATION_B.ToString("X8")))
                    m_remoteBinaryStartAddress = RELAY_START_APPLICATION_B;
            }
            else if (m_remoteFwUploadDevice == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
            {
                if (SearchBinaryHeader(ref binaryImage, "Address 0x" + CAMERA_START_APPLICATION_A.ToString("X8")))
                    m_remoteBinaryStartAddress = CAMERA_START_APPLICATION_A;
                else if (SearchBinaryHeader(ref binaryImage, "Address 0x" + CAMERA_START_APPLICATION_B.ToString("X8")))
                    m_remoteBinaryStartAddress = CAMERA_START_APPLICATION_B;
            }
            else if (m_remoteFwUploadDevice == Protocol.DeviceType.PRO_FC250_RTU_DEVICE)
            {
                if (SearchBinaryHeader(ref binaryImage, "Address 0x" + CAMERA_START_APPLICATION_A.ToString("X8")))
                    m_remoteBinaryStartAddress = CAMERA_START_APPLICATION_A;
                else if (SearchBinaryHeader(ref binaryImage, "Address 0x" + CAMERA_START_APPLICATION_B.ToString("X8")))
                    m_remoteBinaryStartAddress = CAMERA_START_APPLICATION_B;
            }
            else
            {
                if (SearchBinaryHeader(ref binaryImage, "Address 0x" + MMU_START_APPLICATION_A.ToString("X8")))
                    m_remoteBinaryStartAddress = MMU_START_APPLICATION_A;
                else if (SearchBinaryHeader(ref binaryImage, "Address 0x" + MMU_START_APPLICATION_B.ToString("X8")))
                    m_remoteBinaryStartAddress = MMU_START_APPLICATION_B;
            }
            if (m_remoteBinaryStartAddress == uint.MaxValue)
                return LogReturn(-4, "Could not identify the application space for provided binary.");


            // The handset is checked only after the image checks, so an image error is reported
            // even when no handset is present.
            if (!handsetInfo.isConnected || handsetInfo.isBootloader || handsetInfo.firmwareVersion < 1070)
            {
                return LogReturn(-2, "Handset version " + handsetInfo.firmwareVersion.ToString() + " does not support remote firmware updates!");
            }

            // The copy is stored before the worker starts so the worker has data to read from its
            // first step.
            m_remoteBinaryImage = binaryImage.ToArray();
            StartRemoteFwUploadWorker();

            return LogReturn(1, "Remote firmware upload started to " + m_remoteFwUploadDevice.ToString() + " address: " + m_remoteBinaryStartAddress.ToString("X8"));
        }
        public int GetRemoteFwUploadProgress()
        {
            return m_RemotefwUploadProgress;
        }
        /// <summary>
        /// Asks the handset for the stored image descriptor of each slot, from RELAY_A through
        /// RTU_B in enum order, and gathers them into one RemoteFirmwareInfo. A failure for any
        /// slot discards everything and returns null. Each answer is read from m_AppDescriptor
        /// after GetCommandedPacketAsMaster reports success.
        /// </summary>
        public RemoteFirmwareInfo GetRemoteFileInformation()
        {
            Protocol.AppDescriptor binAppDescriptor = new Protocol.AppDescriptor();
            RemoteFirmwareInfo remoteFileInfo = new RemoteFirmwareInfo();

            //Request remote file information for all firmware files on the device
            //Compare CRC to what we are trying to upload
            //Device always acks with data in message.
            for (RemoteFirmwareInfo.RemoteDevice dev = RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_RELAY_A; dev <= RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_RTU_B; dev++)
            {
                // The slot number travels as detail1 of the command.
                if (0 >= GetCommandedPacketAsMaster(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_GET_SD_FIRMARE_IMAGE_INFO, Protocol.PacketType.PRO_PKT_TYPE_APP_DESCRIPTOR, (ushort)dev))
                {
                    Log(LogLevel.DEBUG, "Failed to get remote file info for " + dev.ToString());
                    return null;
                }

                // Bits 16 to 27 of bootloaderVersion pick the field to fill, and the low 16 bits
                // are the version. For example, 0x00030425 gives (0x00030425 & 0x0FFF0000) >> 16 =
                // 3, so cameraA gets version 0x0425. The field comes from the descriptor, not from
                // dev, and any value outside 1 to 6 leaves the result unchanged.
                switch ((m_AppDescriptor.bootloaderVersion & 0x0FFF0000) >> 16)
                {
                    case 0x01:
                        remoteFileInfo.relayA.device = dev;
                        remoteFileInfo.relayA.version = (ushort)(m_AppDescriptor.bootloaderVersion & 0xFFFF);
                        remoteFileInfo.relayA.checksum = m_AppDescriptor.targetChecksum;
                        break;
                    case 0x02:
                        remoteFileInfo.relayB.device = dev;
                        remoteFileInfo.relayB.version = (ushort)(m_AppDescriptor.bootloaderVersion & 0xFFFF);
                        remoteFileInfo.relayB.checksum = m_AppDescriptor.targetChecksum;
                        break;
                    case 0x03:
                        remoteFileInfo.cameraA.device = dev;
                        remoteFileInfo.cameraA.version = (ushort)(m_AppDescriptor.bootloaderVersion & 0xFFFF);
                        remoteFileInfo.cameraA.checksum = m_AppDescriptor.targetChecksum;
                        break;
                    case 0x04:
                        remoteFileInfo.cameraB.device = dev;
                        remoteFileInfo.cameraB.version = (ushort)(m_AppDescriptor.bootloaderVersion & 0xFFFF);
                        remoteFileInfo.cameraB.checksum = m_AppDescriptor.targetChecksum;
                        break;
                    case 0x05:
                        remoteFileInfo.rtuA.device = dev;
                        remoteFileInfo.rtuA.version = (ushort)(m_AppDescriptor.bootloaderVersion & 0xFFFF);
                        remoteFileInfo.rtuA.checksum = m_AppDescriptor.targetChecksum;
                        break;
                    case 0x06:
                        remoteFileInfo.rtuB.device = dev;
                        remoteFileInfo.rtuB.version = (ushort)(m_AppDescriptor.bootloaderVersion & 0xFFFF);
                        remoteFileInfo.rtuB.checksum = m_AppDescriptor.targetChecksum;
                        break;
                }

            }
            Log(LogLevel.DEBUG, "Remote Firmware File succeeded");

            return remoteFileInfo;
        }
        /// <summary>
        /// Returns 0 for a slot outside the open range between INVALID and UNINITIALIZED, -1 when
        /// the handset doesn't accept the command, and 1 on success.
        /// </summary>
        public int DeleteRemoteFirmwareFile(RemoteFirmwareInfo.RemoteDevice device)
        {
            if (device >= RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_UNINITIALIZED || device <= RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_INVALID)
            {
                return LogReturn(0, "Failed to delete remote firmware file " + device.ToString() + " is invalid.");
            }
            
            // The slot goes as detail1 and the command's ack is awaited, so both 0 (ack timeout)
            // and -1 (wrong ack) count as failure here.
            if (0 >= SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_DELETE_SD_FIRMARE_IMAGE, false, (ushort)device))
            {
                return LogReturn(-1, "Failed to delete remote firmware file " + device.ToString() + ". Device did not take command.");
            }

            return LogReturn(1, "Successfully deleted remote file " + device.ToString());

        }
        /// <summary>
        /// A camera target must be connected, out of bootloader mode and at version 1100 or higher.
        /// An RTU target only needs to be connected and out of bootloader mode; its version is not
        /// checked. Returns -1 for a long name or another device type, -2 for a device that isn't
        /// ready, and 1 once the worker starts.
        /// </summary>
        public int StartWaveFileUpload(ref byte[] waveFile, string fileName, Protocol.DeviceType device = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            // Names take 20 bytes with a terminating null, so 19 characters is the longest name
            // accepted and a 20-character name is rejected.
            if (fileName.Length > 19)
            {
                return LogReturn(-1, "Filename must be 20 char or less (including null): " + fileName + " is " + fileName.Length.ToString() + "bytes!");
            }
            if (device == Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE)
            {
                if (!cameraInfo.isConnected)
                {
                    return LogReturn(-2, "Camera is not connected, cannot upload wave file!");
                }
                if (cameraInfo.isBootloader)
                {
                    return LogReturn(-2, "Camera is in bootloader mode, cannot upload wave file!");
                }
                if (cameraInfo.firmwareVersion < 1100)
                {
                    return LogReturn(-2, "Camera version " + cameraInfo.firmwareVersion.ToString() + " does not support wave file uploads!");
                }
            }
            else if (device == Protocol.DeviceType.PRO_FC250_RTU_DEVICE)
            {
                if (!rtuInfo.isConnected)
                {
                    return LogReturn(-2, "RTU is not connected, cannot upload wave file!");
                }
                if (rtuInfo.isBootloader)
                {
                    return LogReturn(-2, "RTU is in bootloader mode, cannot upload wave file!");
                }
            }
            else
            {
                return LogReturn(-1, "Invalid device specified for wave file upload: " + device.ToString());
            }
            
            // The file copy and its name are stored before the worker starts, and the worker is
            // told which device to target.
            m_waveFile = waveFile.ToArray();
            m_waveFileName = fileName;
            StartWaveUploadWorker(device);

            return LogReturn(1, "Wave file uploade started: " + fileName);
        }
        public int GetWaveFileUploadProgress()
        {
            return m_waveFileUploadProgress;
        }

        /// <summary>
        /// Fills the preamble of every outgoing packet, giving each one a packet number one above
        /// the last. The caller sets the destination, type and block beforehand. With immediate
        /// set, the packet is written straight out on the calling thread, ahead of anything already
        /// queued. Otherwise it is queued under the queue's lock and left to be sent later.
        /// </summary>
        private void SendPacket(ref Protocol.GenericPkt pkt, bool immediate = false)
        {
            pkt.pktPreamble.stx = 0x02;
            pkt.pktPreamble.magicNumber = 0xC613;
            pkt.pktPreamble.sourceDevice = Protocol.DeviceType.PRO_PC_DEVICE;
            pkt.pktPreamble.sourceSerial = 789;
            pkt.pktPreamble.pktNumber = ++pktNum;
            pkt.pktPreamble.fwVersion = 555;

            if (immediate)
            {
                WritePacket(ref pkt);
            }
            else
            {
                lock (m_outBoundPackets) m_outBoundPackets.Enqueue(pkt);
                // Packets for ISA devices also signal m_vmsPacketQueuedEvent, so whatever is
                // waiting on that event wakes up.
                if (IsIsaDevice(pkt.pktPreamble.destDevice))
                    m_vmsPacketQueuedEvent.Set();
                Log(LogLevel.DETAILED, "Queued " + pkt.pktPreamble.pktType.ToString() + " for " + pkt.pktPreamble.destDevice.ToString() + " : " + pkt.pktPreamble.destSerial.ToString());
            }
        }

        /// <summary>
        /// Sends a command and waits for a reply packet of pktType, trying up to three times:
        /// numAttempts values 2, 1 and 0 pass the loop test and -1 ends it. Returns 1 when the
        /// reply arrives and -3 when every try fails. Failures to send or to receive are only
        /// logged, and the loop retries.
        /// </summary>
        private int GetCommandedPacket(Protocol.DeviceType device, Protocol.Commands cmd, Protocol.PacketType pktType, ushort detail1 = 0, ushort detail2 = 0, ushort detail3 = 0)
        {
            int numAttempts = 2;
            int TIMEOUT = 2000;
            do
            {
                bool assertBus = true;
                bool immed = false;

                // The relay, the MMU base and ISA devices get the command without the bus
                // asserted, so no master packet follows for them. ISAM waits use 5000 ms instead
                // of 2000.
                if (device == Protocol.DeviceType.PRO_FC250_RELAY_DEVICE || device == Protocol.DeviceType.PRO_MMU_BASE_DEVICE)
                {
                    assertBus = false;
                }
                if (device == Protocol.DeviceType.PRO_ISAM_DEVICE)
                {
                    TIMEOUT = 5000;
                }
                if (IsIsaDevice(device))
                {
                    assertBus = false;
                }

                // The wanted packet is registered before the command goes out, so a reply that
                // arrives before the wait begins is still caught by CheckDesiredPacketRx.
                SetDesiredPacket(pktType);

                //Send command for advertiser
                if (0 < SendCommand(device, cmd, immediate: immed, detail1: detail1, detail2: detail2, detail3: detail3, assertBus: assertBus, waitForAck: true))
                {
                    // The result of this wait is ignored. On a timeout the queue is cleared and
                    // the flow continues anyway.
                    WaitForTxPacket(2000); //Don't send packet until after command is clear
                    if (assertBus == true)
                        SendMasterPacket(device, assertBus);

                    if (CheckDesiredPacketRx(pktType) == true || WaitForRxPacket(pktType, device, TIMEOUT))
                    {
                        if (IsIsaDevice(device))
                            HoldOffMasteringEnd();
                        return LogReturn(1, "Received packet expected from " + device.ToString() + " after sending " + cmd.ToString());
                    }
                    else
                    {
                        Log(LogLevel.DEBUG, "Failed to receive commanded packet, command sent: " + cmd.ToString() + " to " + device.ToString());
                        if (numAttempts <= 0)
                            Log(LogLevel.DEBUG, "Failed to receive commanded packet, max attempts reached");
                    }
                }
                else
                {
                    Log(LogLevel.DEBUG, "Failed to send " + cmd.ToString() + " to " + device.ToString());
                    if (numAttempts <= 0)
                        Log(LogLevel.DEBUG, "Failed sending command, max attempts reached");
                }
            } while (numAttempts-- > 0);
            return LogReturn(-3, "GetCommandedPacket failed max attempts");
        }
        /// <summary>
        /// Same request flow, but the command always asserts the bus, a master packet without
        /// assertion always follows, and a reply that arrived earlier is not checked for. On the
        /// third failed try it returns -2 (no reply) or -1 (command not sent) from inside the loop,
        /// so the last return is not reached.
        /// </summary>
        private int GetCommandedPacketAsMaster(Protocol.DeviceType device, Protocol.Commands cmd, Protocol.PacketType pktType, ushort detail1 = 0, ushort detail2 = 0, ushort detail3 = 0)
        {
            int numAttempts = 2;
            const int TIMEOUT = 2000;
            do
            {
                //Send command for advertiser
                if (0 < SendCommand(device, cmd, false, detail1, detail2, detail3, true, true))
                {
                    WaitForTxPacket(2000); //Don't send packet until after command is clear
                    SendMasterPacket(device, false);
                    if (WaitForRxPacket(pktType, device, TIMEOUT))
                    {
                        return LogReturn(1, "Received packet expected from " + device.ToString() + " after sending " + cmd.ToString());
                    }
                    else
                    {
                        Log(LogLevel.DEBUG, "Failed to receive commanded packet, command sent: " + cmd.ToString() + " to " + device.ToString());
                        if (numAttempts <= 0)
                            return LogReturn(-2, "Failed to receive commanded packet, max attempts reached");
                    }
                }
                else
                {
                    Log(LogLevel.DEBUG, "Failed to send " + cmd.ToString() + " to " + device.ToString());
                    if (numAttempts <= 0)
                        return LogReturn(-1, "Failed sending command, max attempts reached");
                }
            } while (numAttempts-- > 0);
            return LogReturn(-3, "GetCommandedPacket reached unreachable code");
        }

        /// <summary>
        /// Writes a packet, then reads it back with readCmd to check that the device stored it.
        /// Each pass sends pkt with expectMorePackets set, waits for the queue to drain, issues
        /// readCmd, and waits up to 2000 ms for pktType from the device. Returns 1 when the
        /// read-back matches, -2 on a mismatch, 0 when the packet can't be sent, and -1 when no
        /// matching reply comes. Every return is preceded by a master packet sent with assertBus
        /// false.
        /// </summary>
        private int SendAndConfirmPacket(Protocol.DeviceType device, ref Protocol.GenericPkt pkt, Protocol.Commands readCmd, Protocol.PacketType pktType, uint detail1 = 0, uint detail2 = 0, uint detail3 = 0)
        {
            int numAttempts = 2;
            do
            {
                pkt.pktPreamble.expectMorePackets = 1;
                SendPacket(ref pkt, false);
                // A failed send uses up two outer attempts: the decrement here and the one in the
                // loop test. Starting from 2, the first failure leaves 0, and a second failure
                // returns 0.
                if (!WaitForTxPacket(2000))
                {
                    Log(LogLevel.DEBUG, "Failed to send packet " + pkt.pktPreamble.pktType.ToString() + " to " + device.ToString());
                    if (numAttempts > 0)
                        numAttempts--;
                    else
                    {
                        SendMasterPacket(device, false);
                        return LogReturn(0, "Failed to send packet, max attempts reached");            
                    }
                }
                else
                {
                    if(pkt.pktPreamble.destDevice == Protocol.DeviceType.PRO_ISAM_DEVICE || pkt.pktPreamble.destDevice == Protocol.DeviceType.PRO_VMSM_DEVICE || pkt.pktPreamble.destDevice == Protocol.DeviceType.PRO_ISAM_BOOTLOADER_DEVICE)
                    {
                        Thread.Sleep(250); //Give some time to set properly
                    }
                    int packetAttempts = 2;
                    do
                    {
                        // The wanted packet is registered before the read command, so a quick
                        // reply is not missed.
                        m_pktMonitor.SetDesiredPacket(pktType, device);
                        
                        //Send command for advertiser
                        if (0 >= SendCommand(device, readCmd, true, detail1, detail2, detail3, true, false))
                        {
                            SendMasterPacket(device, false);
                            LogReturn(-4, "SendAndConfirmPacket, Device did not respond to command");
                        }
                        SendMasterPacket(device, true);

                        var pktRx = m_pktMonitor.WaitForDesiredPacket(pktType, device, 2000);
                        if (pktRx != null)
                        {
                            if (pktRx.pktPreamble.pktType == pktType)
                            {
                                var comparePkt = pktRx;
                                // ISAM configuration and VMS override limits are compared by their
                                // parsed fields, through Equals and LimitsMatch. All other packet
                                // types are compared byte by byte.
                                if (pktType == Protocol.PacketType.PRO_PKT_TYPE_VMS_ISAM_CONFIG)
                                {
                                    Protocol.IsamConfiguration tx = new Protocol.IsamConfiguration();
                                    Protocol.IsamConfiguration rx = new Protocol.IsamConfiguration();
                                    tx.ParseBlock(ref pkt);
                                    rx.ParseBlock(ref comparePkt);

                                    if (!tx.Equals(rx))
                                    {
                                        SendMasterPacket(device, false);
                                        return LogReturn(-2, "Failed to set " + pkt.pktPreamble.pktType.ToString() + " to " + pkt.pktPreamble.destDevice.ToString() + " " + pkt.pktPreamble.destSerial.ToString());
                                    }
                                }
                                else if (pktType == Protocol.PacketType.PRO_PKT_TYPE_VMS_OVERRIDE_LIMITS)
                                {
                                    Protocol.VmsOverrideLimits tx = new Protocol.VmsOverrideLimits();
                                    Protocol.VmsOverrideLimits rx = new Protocol.VmsOverrideLimits();
                                    tx.ParseBlock(ref pkt);
                                    rx.ParseBlock(ref comparePkt);
                                    
                                    if (!tx.LimitsMatch(rx))
                                    {
                                        SendMasterPacket(device, false);
                                        return LogReturn(-2, "Failed to set " + pkt.pktPreamble.pktType.ToString() + " to " + pkt.pktPreamble.destDevice.ToString() + " " + pkt.pktPreamble.destSerial.ToString());
                                    }
                                }
                                else
                                {

                                    // Each byte of the sent block is compared with the byte at the
                                    // same index of the received block, so the received block must
                                    // be at least as long. The first mismatch is logged with its
                                    // index and fails with -2.
                                    int i = 0;
                                    foreach (byte c in pkt.block)
                                    {
                                        if (c != comparePkt.block[i++])
                                        {
                                            Log(LogLevel.DEBUG, "Byte incorrect at position " + (i - 1).ToString() + ". Expected: " + c.ToString() + " found: " + comparePkt.block[i - 1].ToString());
                                            SendMasterPacket(device, false);
                                            return LogReturn(-2, "Failed to set " + pkt.pktPreamble.pktType.ToString() + " to " + pkt.pktPreamble.destDevice.ToString() + " " + pkt.pktPreamble.destSerial.ToString());
                                        }
                                    }
                                }
                                SendMasterPacket(device, false);
                                return LogReturn(1, pkt.pktPreamble.pktType.ToString() + " set and verified to " + pkt.pktPreamble.destDevice.ToString() + " " + pkt.pktPreamble.destSerial.ToString());
                            }
                            else
                            {
                                // A reply of another type costs one try here and another in the
                                // loop test.
                                packetAttempts--;
                            }

                        }
                        else
                        {
                            Log(LogLevel.DEBUG, "Timeout waiting for packet type " + pktType.ToString());
                            // A timeout retries only while both counters are above zero; otherwise
                            // the method gives up with -1.
                            if (packetAttempts > 0 && numAttempts > 0)
                                packetAttempts--;
                            else
                            {
                                SendMasterPacket(device, false);
                                return LogReturn(-1, "Failed to receive commanded packet, max attempts reached");
                            }
                        }
                    } while (packetAttempts-- > 0);
                }
            } while (numAttempts-- > 0);
            SendMasterPacket(device, false);
            return LogReturn(-1, "Failed to receive commanded packet, max attempts reached");
        }
        /// <summary>
        /// Builds a command packet, sends it under m_commandLock and, for most commands, waits up
        /// to 2000 ms for the device's ack. Returns 1 when the packet is sent and either acked or
        /// no ack is expected, 0 when the ack wait times out, and -1 when the reply is not an ack
        /// for this command. Callers treat only a result above 0 as success.
        /// </summary>
        private int SendCommand(Protocol.DeviceType device, Protocol.Commands command, bool immediate = false, uint detail1 = 0, uint detail2 = 0, uint detail3 = 0, bool assertBus = false, bool waitForAck = true)
        {
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            Protocol.CommandPacket cp = new Protocol.CommandPacket();


            pkt.pktPreamble.destDevice = device;
            // The destination serial comes from GetDeviceSerial for this device type.
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_COMMAND;
            pkt.pktPreamble.expectMorePackets = assertBus == true ? (ushort)1 : (ushort)0;
            pkt.pktPreamble.blockLength = cp.BlockSize();

            cp.command = command;
            cp.detail1 = detail1;
            cp.detail2 = detail2;
            cp.detail3 = detail3;
            pkt.block = cp.ToByteArray();

            if (command != Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET && command != Protocol.Commands.PRO_CMD_HS_ACK_LAST_PACKET) //Don't log these ack spams
                Log(LogLevel.DEBUG, "Sending " + command.ToString() + "(" + ((UInt16)command).ToString() + ") to " + device.ToString() + "detai1: " + detail1.ToString());

            //Send the packet
            // One command at a time awaits its ack: the keep-awake timer's status reads wait their turn.
            lock (m_commandLock)
            {
                SendPacket(ref pkt, immediate);

                // m_CommandIn is replaced before the wait, so a command value left from an earlier
                // exchange is not compared below.
                m_CommandIn = new Protocol.CommandPacket();
                //Wait for a response packet
                if (waitForAck && command != Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET && command != Protocol.Commands.PRO_CMD_HS_ACK_LAST_PACKET && command != Protocol.Commands.PRO_CMD_ACK_PC_COMMAND && command != Protocol.Commands.PRO_CMD_REQUEST_FIRMWARE && CommandAckExpected(device))
                {
                    if (WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, device, 2000))
                    {
                        // A valid ack carries PRO_CMD_ACK_PC_COMMAND with detail1 equal to the
                        // numeric code of the command sent. An ack whose detail1 names a different
                        // command gives -1.
                        if (m_CommandIn.command != Protocol.Commands.PRO_CMD_ACK_PC_COMMAND || m_CommandIn.detail1 != (uint)command)
                            return -1; //Kind of makes sense
                    }
                    else
                    {
                        return 0;
                    }
                }
            }
            return 1;
            
        }
        /// <summary>
        /// Variant for bootloader command packets. It takes no m_commandLock, drains the queue
        /// before waiting, and awaits an ack for 900 ms only from devices at version 2000 or
        /// higher. The return values mean the same as in SendCommand.
        /// </summary>
        private int SendBootloaderCommand(Protocol.DeviceType device, Protocol.Commands command, bool immediate = false, ushort detail1 = 0, ushort detail2 = 0, ushort detail3 = 0, bool assertBus = false)
        {
            Protocol.GenericPkt pkt = new Protocol.GenericPkt();
            Protocol.CommandPacket cp = new Protocol.CommandPacket();

            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_BOOTLOADER_COMMAND;
            pkt.pktPreamble.expectMorePackets = assertBus == true ? (ushort)1 : (ushort)0;
            pkt.pktPreamble.blockLength = cp.BlockSize();

            cp.command = command;
            cp.detail1 = detail1;
            cp.detail2 = detail2;
            cp.detail3 = detail3;
            pkt.block = cp.ToByteArray();

            Log(LogLevel.DEBUG, "Sending " + command.ToString() + " to " + device.ToString());

            //Send the packet
            SendPacket(ref pkt, immediate);
            WaitForTxPacket(2000);

            if (command != Protocol.Commands.PRO_CAM_CMD_ACK_LAST_PACKET && command != Protocol.Commands.PRO_CMD_ACK_PC_COMMAND && command != Protocol.Commands.PRO_CMD_REQUEST_FIRMWARE && GetDeviceVersion(device) >= 2000)
            {
                if (WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_COMMAND, device, 900))
                {
                    if (m_CommandIn.command != Protocol.Commands.PRO_CMD_ACK_PC_COMMAND || m_CommandIn.detail1 != (UInt16)command)
                        return -1; //Kind of makes sense
                }
                else
                {
                    return 0;
                }
            }

            return 1;

        }
        /// <summary>
        /// Waits through m_pktMonitor for pktType from desiredDevice for up to waitTime ms. A
        /// packet that arrives is kept in m_comparePkt and the method returns true; a timeout is
        /// logged and returns false.
        /// </summary>
        private bool WaitForRxPacket(Protocol.PacketType pktType, Protocol.DeviceType desiredDevice = Protocol.DeviceType.PRO_NULL_DEVICE, int waitTime = 900)
        {
            var a = m_pktMonitor.WaitForDesiredPacket(pktType, desiredDevice, waitTime);
            if (a != null)
            {
                m_comparePkt = a;
                Log(LogLevel.DETAILED, String.Format("Received expected packet: {0}", pktType));
                return true;
            }
            Log(LogLevel.DEBUG, String.Format("Timeout waiting for packet {0}", pktType));
            return false;
        }
        private void SetDesiredPacket(Protocol.PacketType pktType)
        {
            m_pktMonitor.SetDesiredPacket(pktType, Protocol.DeviceType.PRO_NULL_DEVICE);
        }
        private bool CheckDesiredPacketRx(Protocol.PacketType pktType)
        {
            return m_pktMonitor.DesiredPacketRecieved(pktType, Protocol.DeviceType.PRO_NULL_DEVICE);
        }
        /// <summary>
        /// Polls the outbound queue once per millisecond until it is empty, so waitTime 2000 allows
        /// about 2000 polls. On timeout the packets still queued are dropped and false is returned,
        /// so later sends start from an empty queue.
        /// </summary>
        private bool WaitForTxPacket(int waitTime = 2000)
        {
            Stopwatch sw = Stopwatch.StartNew();
            do
            {
                if (m_outBoundPackets.Count() == 0)
                    return true;
                Thread.Sleep(1);
            } while (sw.ElapsedMilliseconds < waitTime);
            Log(LogLevel.DEBUG, "Timeout waiting for packets to send. " + m_outBoundPackets.Count().ToString() + " packets queued.");
            m_outBoundPackets.Clear();
            return false;
        }
        /// <summary>
        /// Clears m_deviceDetected, then polls it every 2 ms, so only a detection made after the
        /// flag is cleared counts. With waitTime 2000, iter starts at 1000 and the loop runs up to
        /// 1001 times, about 2 s.
        /// </summary>
        private bool WaitForAnyRxPacket(int waitTime = 2000)
        {
            int iter = waitTime / 2;
            m_deviceDetected = false;
            do
            {
                if (m_deviceDetected == true)
                    break;
                Thread.Sleep(2);
            } while (iter-- > 0);

            return m_deviceDetected;
        }

        /// <summary>
        /// After a 500 ms pause, asks each connected device for its status in turn: handset, relay,
        /// camera, RTU, pamV3 controller, then pamV3 sampler. The first null status ends the
        /// method, so the devices after it in that order are not asked.
        /// </summary>
        private void WaitForDevices(int waitTime = 7500)
        {
            Thread.Sleep(500);
            if (handsetInfo.isConnected && GetHandsetStatus(true, waitTime) == null)
                return;
            if (relayInfo.isConnected && GetRelayStatus(true, waitTime) == null)
                return;
            if (cameraInfo.isConnected && GetCameraStatus(true, waitTime) == null)
                return;
            if (rtuInfo.isConnected && GetRtuStatus(true, waitTime) == null)
                return;
            if (pamV3ControllerInfo.isConnected && GetPamv3ControllerStatus(true, waitTime) == null)
                return;
            if (pamV3SamplerInfo.isConnected)
                GetPamv3SamplerStatus(true, waitTime);
        }

        /// <summary>
        /// Returns -6 if already connected, and otherwise FtdiConnect's result. Only a positive
        /// result starts the timers, marks the link as connected, waits 2.5 s and scans for
        /// devices. When a VMS is found, the method then reads the VMS and ISAM unit info and sends
        /// a keep-alive.
        /// </summary>
        public int Connect(string comPort = "", bool vmsService = false, bool overridePortRestrictions = false)
        {
            if (m_ftdiConnected == true)
                return LogReturn(-6, "Failed to connect - already connected");
            // Clears the shutdown flag that an earlier Disconnect set, before the new link is
            // opened.
            m_forceShutdown = false;
            int connect = FtdiConnect(comPort, vmsService, overridePortRestrictions);
            if (connect > 0)
            {
                // disconnectCheck runs MonitorDeviceConnections every second and keepAliveTimer
                // runs KeepDevicesAwake every 30 s. Both timers are created anew on each
                // successful Connect.
                disconnectCheck = new System.Timers.Timer();
                disconnectCheck.Interval = 1000;
                disconnectCheck.Elapsed += MonitorDeviceConnections;
                disconnectCheck.Start();

                keepAliveTimer = new System.Timers.Timer();
                keepAliveTimer.Interval = 30000;   //Every 30 sec
                keepAliveTimer.Elapsed += KeepDevicesAwake;
                keepAliveTimer.Start();

                m_ftdiConnected = true;
                Thread.Sleep(2500);

                ScanForAllDevices();
                if (vmsInfo.isConnected)
                {
                    VmsGetUnitInfo();
                    IsamGetUnitInfo();
                    VmsKeepAlive(true);
                }
            }
            return LogReturn(connect, "Connect");
        }
        /// <summary>
        /// Closes the FTDI handle first. If that fails it returns 0 and changes nothing else, so
        /// the flags, threads and timers stay as they were. On success it clears the flags, wakes
        /// ftdiHandler, joins the reader and master threads for up to 2 s each, replaces the device
        /// records and stops both timers.
        /// </summary>
        public int Disconnect()
        {

            FTDI.FT_STATUS status = 0;

            status = m_ftdiDevice.Close();
            if (status != FTDI.FT_STATUS.FT_OK)
            { return LogReturn(0, "FTDI.Close failed: " + status.ToString()); }

            m_ftdiConnected = false;
            m_deviceDetected = false;

            m_continueProcessing = false;
            m_forceShutdown = true;
            // Set releases any thread waiting on ftdiHandler, so it can see the cleared flags.
            if (ftdiHandler != null)
                ftdiHandler.Set();
            // The reader and the master must be gone before a new Connect on this object uses the link again.
            foreach (Thread t in new[] { m_thrdReadData, m_thrdPcMaster })
                if (t != null && t != Thread.CurrentThread)
                    t.Join(2000);

            // Each device record is replaced with a new DeviceInfo, so connection state and
            // versions from the old link are dropped.
            handsetInfo = new DeviceInfo();
            cameraInfo = new DeviceInfo();
            rtuInfo = new DeviceInfo();
            relayInfo = new DeviceInfo();
            pamV3ControllerInfo = new DeviceInfo();
            pamV3SamplerInfo = new DeviceInfo();
            cellAppInfo = new DeviceInfo();
            vmsInfo = new DeviceInfo();
            isamInfo = new DeviceInfo();

            // Null checks cover a Disconnect made without any earlier successful Connect, where
            // the timers were never created.
            if (keepAliveTimer != null)
                keepAliveTimer.Stop();
            if (disconnectCheck != null)
                disconnectCheck.Stop();

            return LogReturn(1, "FTDI.Close() successful");
        }
    }
}
