/*
 * Runs the long device transfers of L250 on BackgroundWorker threads. These are a firmware update
 * through a device bootloader, a bootloader replacement through an updater application, a firmware
 * upload to the handset, and a wave file upload; a restartable log download monitor and two
 * logging helpers sit alongside them. Each Start method wires a worker to its DoWork,
 * ProgressChanged and RunWorkerCompleted handlers, so the fields it reads (image array, start
 * address, target device) must be set before the call. The firmware workers cut the image into
 * BinaryImage blocks, send each with SendPacket, wait for a reply with WaitForRxPacket, verify it
 * and resend on failure. They leave an int code in e.Result, which the Complete handlers turn into
 * SUCCESS when positive and FAIL otherwise; the wave worker raises its result event itself.
 */
using System;
using System.Linq;
using System.Text;
using System.Threading;
using System.IO;
using System.Diagnostics;
using System.ComponentModel;
using static L250_DLL.Protocol;
namespace L250_DLL
{
    public partial class L250
    {




        #region FIRMWARE UPDATES
        /// <summary>
        /// Runs on the bwFwUpdate thread once the target is in its bootloader. It waits for boot
        /// status, streams m_binaryImage in blocks from m_binaryStartAddress, sends an
        /// AppDescriptor with the image byte sum, then polls for the restarted application.
        /// e.Result is 100 on completion, -1 when no boot status arrives, -3 when a block is never
        /// acknowledged, and -2 when an acknowledged block still fails verification after its three
        /// sends.
        /// </summary>
        private void FwUpdateWorker(object sender, DoWorkEventArgs e)
        {
            // ATTEMPTS seeds retries for the boot status wait only; the same variable is reused
            // later as the per-block send budget and as the count of post-update status polls.
            const int ATTEMPTS = 5;
            // toggle starts true so that only the very first block is sent without release and
            // followed by WaitForTxPacket; it is flipped right after that send and stays false for
            // the rest of the image.
            bool toggle = true;
            int retryCount = 0;
            int retries = ATTEMPTS;


            // Camera, RTU and MMU bootloaders whose GetBootVersion is below 2000 get a 6000 ms
            // head start instead of 1000 ms before boot status is polled.
            if ((GetBootVersion(m_fwUpdateDevice) < 2000) && ( (m_fwUpdateDevice == DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE) ||
                (m_fwUpdateDevice == DeviceType.PRO_RTU_BOOTLOADER_DEVICE) ||
                (m_fwUpdateDevice == DeviceType.PRO_MMU_BOOTLOADER_DEVICE)))
            {
                Thread.Sleep(6000);
            }
            else
            {
                Thread.Sleep(1000);
            }
            // Up to six waits of 1000 ms for a boot status packet. A hit on one of the first five
            // waits breaks out with retries still positive; otherwise the count ends at zero or
            // below and the check that follows fails the update.
            do
            {
                if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_BOOT_STATUS, m_fwUpdateDevice, 1000))
                {
                    break;
                }
            }
            while (retries-- != 0);

            // -1 means nothing has been sent to the device yet; the image transfer is not
            // attempted.
            if (0 >= retries)
            {
                e.Result = -1;
                Log(LogLevel.DEBUG, "FW Update Failed: Bootloader was detected, but stopped rx packets");
                return;
            }

            var pkt = new GenericPkt();
            var binImage = new BinaryImage();
            // Byte sum of the raw image bytes only, excluding the 0xff padding and wrapping at
            // 2^32; it is sent at the end as AppDescriptor.pcChecksum.
            uint checksum = 0;
            

            // The preamble is built once and reused for every block. Only expectMorePackets
            // changes, dropping to 0 on the last block, and that value is still in place when the
            // descriptor is sent.
            pkt.pktPreamble.destDevice = m_fwUpdateDevice;
            pkt.pktPreamble.blockLength = binImage.BlockSize();
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_BINARY_IMAGE;
            pkt.pktPreamble.expectMorePackets = 1;
            // Each block carries its own load address, starting at m_binaryStartAddress and
            // advanced by binaryLength after every verified block.
            binImage.address = m_binaryStartAddress;
            binImage.isLastBlock = false;
            bwFwUpdate.ReportProgress(0);
            int idx = 0;
            // i walks the whole image while idx is the slot inside the current block; a block goes
            // out when idx reaches the last slot or the image ends. With a binaryLength of 512, a
            // 1300-byte image goes out as bytes 0-511, 512-1023, then 1024-1299 followed by 236
            // bytes of 0xff.
            for (uint i = 0; i < m_binaryImage.Length; i++)
            {

                checksum += m_binaryImage[i];
                binImage.binary[idx] = m_binaryImage[i];


                if ((((idx + 1) % binImage.binaryLength) == 0) || ((i + 1) == m_binaryImage.Length))
                {
                    // On the final byte idx is stepped past it and the rest of the block is padded
                    // with 0xff, so a full binaryLength block is always sent. When the image
                    // length is an exact multiple of binaryLength, idx already equals binaryLength
                    // and the pad loop does nothing.
                    if ((i + 1) == m_binaryImage.Length)
                    {
                        pkt.pktPreamble.expectMorePackets = 0;
                        binImage.isLastBlock = true;
                        idx++;

                        for (; idx < binImage.binaryLength; idx++)
                        {
                            binImage.binary[idx] = 0xff;
                        }
                    }

                    pkt.block = binImage.ToByteArray();
                    // Three sends per block: a missed reply or failed check decrements retries and
                    // loops back to resend the same block until the count reaches 0.
                    retries = 3;
                    retryCount++;
                    while (true)
                    {
                        SendPacket(ref pkt, !toggle); // don't release
                        // Only the first send waits up to 2000 ms for transmission and allows 900
                        // ms for the reply. Because toggle is flipped before that reply wait, a
                        // resend of the first block and every later block take the else branch
                        // with 500 ms.
                        if (toggle == true)
                        {
                            //end of block / 
                            WaitForTxPacket(2000);
                            toggle = !toggle;

                            // Devices at version 2000 or above are expected to answer with a
                            // bootloader command packet whose detail2 is compared with a byte sum.
                            // Older devices are expected to echo the block as a binary image
                            // packet, which is compared byte for byte.
                            if (GetDeviceVersion(m_fwUpdateDevice) >= 2000)
                            {
                                if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_BOOTLOADER_COMMAND, m_fwUpdateDevice, 900) == false)
                                {
                                    Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                    if (--retries > 0)
                                    {
                                        continue;
                                    }

                                    e.Result = -3;
                                    return;
                                }
                            }
                            else
                            {
                                if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_BINARY_IMAGE, m_fwUpdateDevice, 900) == false)
                                {
                                    Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                    if (--retries > 0)
                                    {
                                        continue;
                                    }

                                    e.Result = -3;
                                    return;
                                }

                            }

                        }
                        else
                        {

                            if (GetDeviceVersion(m_fwUpdateDevice) >= 2000)
                            {
                                if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_BOOTLOADER_COMMAND, m_fwUpdateDevice, 500) == false)
                                {
                                    Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                    if (--retries > 0)
                                    {
                                        continue;
                                    }

                                    e.Result = -3;
                                    return;
                                }
                            }
                            else
                            {
                                if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_BINARY_IMAGE, m_fwUpdateDevice, 500) == false)
                                {
                                    Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                    if (--retries > 0)
                                    {
                                        continue;
                                    }

                                    e.Result = -3;
                                    return;
                                }

                            }

                        }


                        // The sum covers the full binaryLength, padding included, so for the last
                        // block the 0xff bytes count toward the value compared with
                        // m_CommandIn.detail2.
                        if (GetDeviceVersion(m_fwUpdateDevice) >= 2000)
                        {
                            uint reCheckSum = 0;
                            for (int ii = 0; ii < binImage.binaryLength; ii++)
                            {
                                reCheckSum += binImage.binary[ii];
                            }

                            if (reCheckSum != m_CommandIn.detail2)
                            {
                                Log(LogLevel.DEBUG, "Bad checksum on packet " + retryCount.ToString());
                                if (--retries > 0)
                                {
                                    continue;
                                }
                                e.Result = -2;
                                return;
                            }
                        }
                        else
                        {
                            // For older devices m_BinaryImage holds the received block. The first
                            // differing byte is logged with its offset and sets resend, because a
                            // continue inside this for loop would not reach the outer while.
                            bool resend = false;
                            for (int ii = 0; ii < binImage.binaryLength; ii++)
                            {
                                if (binImage.binary[ii] != m_BinaryImage.binary[ii])
                                {
                                    Log(LogLevel.DEBUG, "Bad checksum on packet " + retryCount.ToString() +
                                        ". Expected byte at offset " + ii.ToString() + ": " + binImage.binary[ii].ToString() + ", Rx: " + m_BinaryImage.binary[ii].ToString());

                                    if (--retries > 0)
                                    {
                                        resend = true;
                                        break;
                                    }
                                    e.Result = -2;
                                    return;
                                }

                            }

                            if (resend)
                            {
                                continue;
                            }

                        }
                        // Only a verified block leaves the retry loop; every failure path above
                        // either continues or returns.
                        break;
                    }


                    // idx is set to -1 so that the idx++ at the end of this iteration starts the
                    // next block at slot 0.
                    idx = -1;
                    binImage.address += binImage.binaryLength;
                    // Progress uses the index of the block's last byte. A 2048-byte image with
                    // 512-byte blocks therefore reports 24, 49, 74 and 99 before the final 100.
                    m_fwUpdateProgress = (int)(((i * 100) / (m_binaryImage.Length)));
                    bwFwUpdate.ReportProgress(m_fwUpdateProgress);
                }
                idx++;
            }

            //send the image end
            var imgDesc = new AppDescriptor();
            // The descriptor reuses pkt, so destDevice and expectMorePackets 0 carry over from the
            // last block. endAddress is one past the last image byte: start 0x1000 with 1300 bytes
            // gives 0x1514.
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_APP_DESCRIPTOR;
            pkt.pktPreamble.blockLength = imgDesc.BlockSize();
            imgDesc.startAddress = m_binaryStartAddress;
            imgDesc.endAddress = (uint)(m_binaryStartAddress + m_binaryImage.Length);
            imgDesc.pcChecksum = checksum;
            pkt.block = imgDesc.ToByteArray();
            // Sent with release true and with no reply wait; the polls below are the only sign
            // that the new application started.
            SendPacket(ref pkt, true);

            // retries now counts status polls. Each do-while below runs up to six times about 500
            // ms apart, after an initial 3000 ms sleep.
            retries = 5;
            // A fresh SLAVE_SPEAK packet with no payload, addressed by the target's serial, is
            // sent alongside each status request in the loops below.
            pkt =new GenericPkt();
            
            pkt.pktPreamble.destDevice = m_fwUpdateDevice;
            pkt.pktPreamble.destSerial = (uint)GetDeviceSerial(m_fwUpdateDevice);
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_SLAVE_SPEAK;
            pkt.pktPreamble.expectMorePackets = 0;
            pkt.pktPreamble.blockLength = 0;

            // Each branch clears firmwareVersion in the matching info struct and polls until it
            // turns nonzero, which the loop itself never writes. The worker still finishes with
            // 100 whether or not a version appears.
            if ((m_fwUpdateDevice == DeviceType.PRO_FC250_HANDSET_DEVICE) || (m_fwUpdateDevice == DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE))
            {
                //wait an extra 3000ms for the app to start running and set up the serial ports, then unsubscribe from status pkts
                Thread.Sleep(3000);
                handsetInfo.firmwareVersion = 0;
                //keep checking until found
                do
                {
                    SendCommand(DeviceType.PRO_FC250_HANDSET_DEVICE, Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, true, 0, 0, 0, true, true);
                    SendPacket(ref pkt);
                    Thread.Sleep(500);
                }
                while ((--retries >= 0) && (handsetInfo.firmwareVersion == 0));

            }
            else if ((m_fwUpdateDevice == DeviceType.PRO_PAMV3_SAMPLER_DEVICE) || (m_fwUpdateDevice == DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE))
            {
                //wait an extra 3000ms for the app to start running and set up the serial ports, then unsubscribe from status pkts
                Thread.Sleep(3000);
                // The sampler branch polls with the handset status command, addressed to
                // PRO_PAMV3_SAMPLER_DEVICE.
                pamV3SamplerInfo.firmwareVersion = 0;
                //keep checking until found
                do
                {
                    SendCommand(DeviceType.PRO_PAMV3_SAMPLER_DEVICE, Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, true, 0, 0, 0, true, true);
                    SendPacket(ref pkt);
                    Thread.Sleep(500);
                }
                while ((--retries >= 0) && (pamV3SamplerInfo.firmwareVersion == 0));
            }
            else if ((m_fwUpdateDevice == DeviceType.PRO_FC250_RELAY_DEVICE) || (m_fwUpdateDevice == DeviceType.PRO_RELAY_BOOTLOADER_DEVICE))
            {
                //wait an extra 3000ms for the app to start running and set up the serial ports, then unsubscribe from status pkts
                Thread.Sleep(3000);
                // The relay branch, like the final else branch, sends nothing while polling and
                // only waits. The relay branch then sleeps a further 5000 ms.
                relayInfo.firmwareVersion = 0;
                //keep checking until found
                do
                {
                    Thread.Sleep(500);
                }
                while ((--retries >= 0) && (relayInfo.firmwareVersion == 0));

                //give it 5 seconds to finish post booting!
                Thread.Sleep(5000);



            }
            else if ((m_fwUpdateDevice == DeviceType.PRO_FC250_CAMERA_DEVICE) || (m_fwUpdateDevice == DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE))
            {
                //wait an extra 3000ms for the app to start running and set up the serial ports, then unsubscribe from status pkts
                Thread.Sleep(3000);
                cameraInfo.firmwareVersion = 0;
                //keep checking until found
                do
                {
                    SendCommand(DeviceType.PRO_FC250_CAMERA_DEVICE, Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, true, 0, 0, 0, true, true);
                    SendPacket(ref pkt);

                    Thread.Sleep(500);
                }
                while ((--retries >= 0) && (cameraInfo.firmwareVersion == 0));

            }
            else if ((m_fwUpdateDevice == DeviceType.PRO_FC250_RTU_DEVICE) || (m_fwUpdateDevice == DeviceType.PRO_RTU_BOOTLOADER_DEVICE))
            {
                //wait an extra 3000ms for the app to start running and set up the serial ports, then unsubscribe from status pkts
                Thread.Sleep(3000);
                // The RTU branch is queried with the camera status command.
                rtuInfo.firmwareVersion = 0;
                //keep checking until found
                do
                {
                    SendCommand(DeviceType.PRO_FC250_RTU_DEVICE, Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, true, 0, 0, 0, true, true);
                    SendPacket(ref pkt);

                    Thread.Sleep(500);
                }
                while ((--retries >= 0) && (rtuInfo.firmwareVersion == 0));

            }
            else
            {
                //wait an extra 3000ms for the app to start running and set up the serial ports, then unsubscribe from status pkts
                Thread.Sleep(3000);
                // Every device type not matched above, including the MMU, lands here and watches
                // pamV3ControllerInfo.
                pamV3ControllerInfo.firmwareVersion = 0;
                //keep checking until found
                do
                {
                    Thread.Sleep(500);
                }
                while ((--retries >= 0) && (pamV3ControllerInfo.firmwareVersion == 0));
            }

            //send one subscribe packet to make sure it stops if it still hasn't heard
            pkt.pktPreamble.destDevice = DeviceType.PRO_BROADCAST_DEVICE;
            // The SLAVE_SPEAK packet is sent once more to the broadcast device before the final
            // 100 progress report.
            pkt.pktPreamble.expectMorePackets = 0;
            SendPacket(ref pkt);
            Thread.Sleep(100);
            bwFwUpdate.ReportProgress(100);
            e.Result = 100;
        }
        /// <summary>
        /// Runs on completion of FwUpdateWorker. Any positive e.Result raises SUCCESS; zero or
        /// negative logs the code and raises FAIL.
        /// </summary>
        private void FwUpdateComplete(object sender, RunWorkerCompletedEventArgs e)
        {
            if ((int)e.Result > 0)
            {
                Log(LogLevel.DEBUG, "Firmware Update Successful.");
                OnFwUploadResult(new FwUploadArgs(FwUploadResults.SUCCESS));
                return;
            }
            Log(LogLevel.DEBUG, "Firmware Update Failed. Code: " + e.Result.ToString());
            OnFwUploadResult(new FwUploadArgs(FwUploadResults.FAIL));
        }
        /// <summary>
        /// Requires m_fwUpdateDevice, m_binaryImage and m_binaryStartAddress to be set first,
        /// because the worker reads them on its own thread. A call while a previous worker is busy
        /// only writes a debug line. Otherwise a new BackgroundWorker is created and wired on every
        /// call.
        /// </summary>
        private void StartFwUpdateWorker()
        {
            if (bwFwUpdate != null && bwFwUpdate.IsBusy == true)
            {
                System.Diagnostics.Debug.WriteLine("worker already running");
            }
            else
            {
                //create a new BackgroundWorker object.
                bwFwUpdate = new System.ComponentModel.BackgroundWorker();
                //must enable this property for progress update support
                bwFwUpdate.WorkerReportsProgress = true;
                //hook up the event handlers
                bwFwUpdate.DoWork += new DoWorkEventHandler(FwUpdateWorker);
                bwFwUpdate.RunWorkerCompleted += new RunWorkerCompletedEventHandler(FwUpdateComplete);
                bwFwUpdate.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(OnFwUpdateProgress);
                bwFwUpdate.RunWorkerAsync();
                Log(LogLevel.DEBUG, "FW update worker started");
            }

        }
        #endregion


        #region BOOTLOADER UPDATES
        /// <summary>
        /// Replaces the bootloader through a bootloader-updater application. It sends
        /// m_bootBinaryImage from m_bootBinaryStartAddress with the same block framing as
        /// FwUpdateWorker, asks the device to transfer it, then sends a launch command and waits
        /// for boot status. e.Result is 100 on success, -1 when status packets stop, -3 when a
        /// block is never acknowledged, and -2 on a failed block check or when no boot status
        /// follows the launch.
        /// </summary>
        private void BootUpdateWorker(object sender, DoWorkEventArgs e)
        {
            const int ATTEMPTS = 5;
            bool toggle = true;
            int retryCount = 0;
            int retries = ATTEMPTS;
            PacketType packetType;
            Commands launchCommand;

            // Each updater device type selects the status packet it is expected to emit and the
            // command that starts the new bootloader. Unlisted types fall back to boot status and
            // PRO_CAM_CMD_RESET.
            switch (m_bootUpdateDevice)
            {
                case Protocol.DeviceType.PRO_HANDSET_BOOTLOADER_APPLICATION_DEVICE:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS;
                    launchCommand = Commands.PRO_CMD_RESET;
                    break;
                case Protocol.DeviceType.PRO_RELAY_BOOTLOADER_APPLICATION_DEVICE:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_RELAY_STATUS;
                    launchCommand = Commands.PRO_CMD_TEST_WDT;
                    break;
                case Protocol.DeviceType.PRO_CAMERA_BOOTLOADER_APPLICATION_DEVICE:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_CAMERA_250_STATUS;
                    launchCommand = Commands.PRO_CAM_CMD_RESET;
                    break;
                case Protocol.DeviceType.PRO_RTU_BOOTLOADER_APPLICATION_DEVICE:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_RTU_STATUS;
                    launchCommand = Commands.PRO_CAM_CMD_RESET;
                    break;
                case Protocol.DeviceType.PRO_MMU_BOOTLOADER_APPLICATION_DEVICE:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS;
                    launchCommand = Commands.PRO_CAM_CMD_RESET;
                    break;
                case Protocol.DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_APPLICATION_DEVICE:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_PAMV3_SAMPLER_STATUS;
                    launchCommand = Commands.PRO_CMD_RESET;
                    break;
                default:
                    packetType = Protocol.PacketType.PRO_PKT_TYPE_BOOT_STATUS;
                    launchCommand = Commands.PRO_CAM_CMD_RESET;
                    break;
            }

            // A single 7500 ms wait for that status packet, with no retry, before anything is
            // sent.
            if (WaitForRxPacket(packetType, m_bootUpdateDevice, 7500) == false)
            {
                e.Result = -1;
                Log(LogLevel.DEBUG, "Boot Update Failed: boot updater was detected, but stopped rx packets");
                return;
            }

            var pkt = new GenericPkt();
            var binImage = new BinaryImage();
            uint checksum = 0;

            pkt.pktPreamble.destDevice = m_bootUpdateDevice;
            pkt.pktPreamble.blockLength = binImage.BlockSize();
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_BINARY_IMAGE;
            pkt.pktPreamble.expectMorePackets = 1;
            binImage.address = m_bootBinaryStartAddress;
            binImage.isLastBlock = false;
            bwBootUpdate.ReportProgress(0);
            // toggle is cleared before the loop. As a result, every block is sent with release
            // true, no WaitForTxPacket follows a block, and every reply wait is 500 ms.
            toggle = false;
            int idx = 0;
            for (uint i = 0; i < m_bootBinaryImage.Length; i++)
            {

                checksum += m_bootBinaryImage[i];
                binImage.binary[idx] = m_bootBinaryImage[i];


                if ((((idx + 1) % binImage.binaryLength) == 0) || ((i + 1) == m_bootBinaryImage.Length))
                {
                    if ((i + 1) == m_bootBinaryImage.Length)
                    {
                        pkt.pktPreamble.expectMorePackets = 0;
                        binImage.isLastBlock = true;
                        idx++;

                        for (; idx < binImage.binaryLength; idx++)
                        {
                            binImage.binary[idx] = 0xff;
                        }
                    }

                    pkt.block = binImage.ToByteArray();
                    // Three sends per block, as in FwUpdateWorker. Here every device is checked
                    // the same way: the padded block sum is compared with detail2 of a command
                    // packet.
                    retries = 3;
                    retryCount++;
                    while (true)
                    {
                        SendPacket(ref pkt, !toggle); // don't release
                        if (toggle == true)
                        {
                            //end of block / 
                            WaitForTxPacket(2000);
                            toggle = !toggle;
                            if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, m_bootUpdateDevice, 900) == false)
                            {
                                Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                if (--retries > 0)
                                {
                                    continue;
                                }

                                e.Result = -3;
                                return;
                            }
                        }
                        else
                        {
                            if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, m_bootUpdateDevice, 500) == false)
                            {
                                Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                if (--retries > 0)
                                {
                                    continue;
                                }

                                e.Result = -3;
                                return;
                            }
                        }

                        uint reCheckSum = 0;
                        for (int ii = 0; ii < binImage.binaryLength; ii++)
                        {
                            reCheckSum += binImage.binary[ii];
                        }

                        if (reCheckSum != m_CommandIn.detail2)
                        {
                            Log(LogLevel.DEBUG, "Bad checksum on packet " + retryCount.ToString());
                            if (--retries > 0)
                            {
                                continue;
                            }

                            e.Result = -2;
                            return;
                        }
                        break;
                    }


                    // idx restarts at 0 after the idx++ below, and the next block's address moves
                    // on by binaryLength.
                    idx = -1;
                    binImage.address += binImage.binaryLength;
                    // Progress has the same form as in FwUpdateWorker: the last byte's index times
                    // 100 over the image length.
                    m_bootUpdateProgress = (int)(((i * 100) / (m_bootBinaryImage.Length)));
                    bwBootUpdate.ReportProgress(m_bootUpdateProgress);
                }
                idx++;
            }



            //send launch command 
            SendCommand(m_bootUpdateDevice, Commands.PRO_CMD_TRANSFER_BOOTLOADER, true, 0, 0, 0, false, true);
            // The transfer command is sent with release true, and the transmit wait runs before
            // the long status wait begins.
            WaitForTxPacket(2000);

            if (WaitForRxPacket(packetType, m_bootUpdateDevice, 15000) == false)   //REQUIRES 12s MAX WAIT
            {
                e.Result = -1;
                Log(LogLevel.DEBUG, "Boot Update Failed: boot updater was detected, but stopped rx packets after tranfer of bootloader");
                return;
            }

            // 500 ms pauses surround the launch command; the new bootloader then has 6000 ms to
            // report boot status.
            Thread.Sleep(500);
            SendCommand(m_bootUpdateDevice, launchCommand, false, 0, 0, 0, false, true);
            WaitForTxPacket(2000);
            Thread.Sleep(500);

            if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_BOOT_STATUS, m_bootUpdateDevice, 6000) == false)
            {
                // This reuses code -2, so in the completion log a launch failure looks the same as
                // a failed block check.
                e.Result = -2;
                Log(LogLevel.DEBUG, "Boot Update Failed: failed to launch bootloader");
                return;
            }
            else
            {
                bwBootUpdate.ReportProgress(100);
                e.Result = 100;
            }
        }
        /// <summary>
        /// Runs on completion of BootUpdateWorker. Any positive e.Result raises SUCCESS; anything
        /// else logs the code and raises FAIL.
        /// </summary>
        private void BootUpdateComplete(object sender, RunWorkerCompletedEventArgs e)
        {
            if ((int)e.Result > 0)
            {
                Log(LogLevel.DEBUG, "Bootloader Update Successful.");
                OnBootUploadResult(new BootUploadArgs(BootUploadResults.SUCCESS));
                return;
            }
            Log(LogLevel.DEBUG, "Bootloader Update Failed. Code: " + e.Result.ToString());
            OnBootUploadResult(new BootUploadArgs(BootUploadResults.FAIL));

        }
        /// <summary>
        /// Requires m_bootUpdateDevice, m_bootBinaryImage and m_bootBinaryStartAddress to be set
        /// first. A busy worker blocks a second start; otherwise a new worker is built and wired on
        /// every call.
        /// </summary>
        private void StartBootUpdateWorker()
        {
            if (bwBootUpdate != null && bwBootUpdate.IsBusy == true)
            {
                System.Diagnostics.Debug.WriteLine("worker already running");
            }
            else
            {
                //create a new BackgroundWorker object.
                bwBootUpdate = new System.ComponentModel.BackgroundWorker();
                //must enable this property for progress update support
                bwBootUpdate.WorkerReportsProgress = true;
                //hook up the event handlers
                bwBootUpdate.DoWork += new DoWorkEventHandler(BootUpdateWorker);
                bwBootUpdate.RunWorkerCompleted += new RunWorkerCompletedEventHandler(BootUpdateComplete);
                bwBootUpdate.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(OnBootUpdateProgress);
                bwBootUpdate.RunWorkerAsync();
                Log(LogLevel.DEBUG, "Bootloader update worker started");
            }

        }
        #endregion


        #region REMOTE FW UPLOADS
        /// <summary>
        /// Sends a firmware over the FLM to update the handset and unit
        /// </summary>

        private void RemoteFwUploadWorker(object sender, DoWorkEventArgs e)
        {
            // ATTEMPTS feeds one retry budget for the whole upload, not one per block: the fifth
            // missed reply or bad checksum anywhere in the image ends it.
            const int ATTEMPTS = 5;
            bool toggle = true;
            int retryCount = 0;
            int retries = ATTEMPTS;
            uint reCheckSum;
            uint checksum = 0;
            GenericPkt pkt = new GenericPkt();
            BinaryImage binImage = new BinaryImage();
            // The target is always the handset, addressed by handsetInfo.serial, so that serial
            // must be known before the worker starts.
            pkt.pktPreamble.destDevice = Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE;
            pkt.pktPreamble.destSerial = (uint)(handsetInfo.serial);
            pkt.pktPreamble.blockLength = binImage.BlockSize();
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_BINARY_IMAGE;
            pkt.pktPreamble.expectMorePackets = 1;
            binImage.isLastBlock = false;
            bwRemoteFwUpload.ReportProgress(0);
            bool resend = true;
            // Any failure sets resend and breaks out of the for loop. This outer loop then
            // restarts the whole image from m_remoteBinaryStartAddress, not just the failed block.
            // It first restores expectMorePackets, isLastBlock and binaryLength, because the
            // previous pass may have changed them.
            while (resend)
            {
                resend = false;
                pkt.pktPreamble.expectMorePackets = 1;
                binImage.isLastBlock = false;
                // binaryLength is forced back to 512. A shortened length left over from a previous
                // pass's last block would otherwise shift the (idx + 1) % binaryLength block
                // boundary.
                binImage.binaryLength = 512;
                binImage.address = m_remoteBinaryStartAddress;
                int idx = 0;
                for (uint i = 0; i < m_remoteBinaryImage.Length; i++)
                {

                    checksum += m_remoteBinaryImage[i];
                    binImage.binary[idx] = m_remoteBinaryImage[i];


                    if ((((idx + 1) % binImage.binaryLength) == 0) || ((i + 1) == m_remoteBinaryImage.Length))
                    {
                        if ((i + 1) == m_remoteBinaryImage.Length)
                        {
                            pkt.pktPreamble.expectMorePackets = 0;
                            binImage.isLastBlock = true;
                            idx++;

                            for (; idx < binImage.binaryLength; idx++)
                            {
                                binImage.binary[idx] = 0xff;
                            }
                            // Padding has already filled the buffer with 0xff up to 512 bytes, and
                            // only then is binaryLength cut to the real byte count of the last
                            // block. For a 1300-byte image, i = 1299 gives 1299 % 512 + 1 = 276.
                            binImage.binaryLength = (ushort)((i % 512) + 1);
                        }
                        else
                        {
                            binImage.binaryLength = 512;
                        }
                        pkt.block = binImage.ToByteArray();
                        retryCount++;



                        // Sent once per attempt; unlike FwUpdateWorker there is no inner retry
                        // loop, and a failure goes back through the outer restart.
                        SendPacket(ref pkt, !toggle); // don't release


                        // Only the first send of the upload waits for transmission and gets 900 ms
                        // for the command reply. A restart keeps toggle false, so it uses 500 ms.
                        if (toggle == true)
                        {

                            //end of block / 

                            WaitForTxPacket(2000);
                            toggle = !toggle;

                            if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, 900) == false)
                            {
                                Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                if (--retries > 0)
                                {
                                    // A 50 ms pause comes before the restart after a missed reply;
                                    // a checksum mismatch restarts without it.
                                    Thread.Sleep(50);
                                    resend = true;
                                    break;
                                }
                                e.Result = -3;
                                return;

                            }
                        }
                        else
                        {
                            if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, 500) == false)
                            {
                                Log(LogLevel.DEBUG, "Failed to recieve binary packet " + retryCount.ToString());
                                if (--retries > 0)
                                {
                                    Thread.Sleep(50);
                                    resend = true;
                                    break;
                                }

                                e.Result = -3;
                                return;
                            }
                        }
                        // The sum covers only binaryLength bytes, so the last block's 0xff padding
                        // is left out; FwUpdateWorker and BootUpdateWorker include it.
                        reCheckSum = 0;
                        for (int ii = 0; ii < binImage.binaryLength; ii++)
                        {
                            reCheckSum += binImage.binary[ii];
                        }

                        if (reCheckSum != m_CommandIn.detail2)
                        {
                            Log(LogLevel.DEBUG, "Bad checksum on packet " + retryCount.ToString());
                            if (--retries > 0)
                            {
                                resend = true;
                                break;
                            }

                            e.Result = -2;
                            return;
                        }

                        idx = -1;
                        // The address advances by the bytes actually carried: 512 for every block
                        // but the last.
                        binImage.address = (uint)(binImage.binaryLength + binImage.address);
                        // Progress is computed as in FwUpdateWorker. After a restart it starts
                        // again from the low values of the first blocks.
                        m_RemotefwUploadProgress = (int)(((i * 100) / (m_remoteBinaryImage.Length)));
                        bwRemoteFwUpload.ReportProgress(m_RemotefwUploadProgress);
                    }
                    idx++;
                }
                
            }

     
            bwRemoteFwUpload.ReportProgress(100);
            e.Result = 100;
        }
        private void RemoteFwUploadComplete(object sender, RunWorkerCompletedEventArgs e)
        {
            if ((int)e.Result > 0)
            {
                Log(LogLevel.DEBUG, "Remote Firmware Upload Successful.");
                OnRemoteFwUploadResult(new FwUploadArgs(FwUploadResults.SUCCESS));
                return;
            }
            Log(LogLevel.DEBUG, "Remote Firmware Upload Failed. Code: " + e.Result.ToString());
            OnRemoteFwUploadResult(new FwUploadArgs(FwUploadResults.FAIL));
        }
        private void StartRemoteFwUploadWorker()
        {
            if (bwRemoteFwUpload != null && bwRemoteFwUpload.IsBusy == true)
            {
                System.Diagnostics.Debug.WriteLine("worker already running");
            }
            else
            {
                //create a new BackgroundWorker object.
                bwRemoteFwUpload = new System.ComponentModel.BackgroundWorker();
                //must enable this property for progress update support
                bwRemoteFwUpload.WorkerReportsProgress = true;
                //hook up the event handlers
                bwRemoteFwUpload.DoWork += new DoWorkEventHandler(RemoteFwUploadWorker);
                bwRemoteFwUpload.RunWorkerCompleted += new RunWorkerCompletedEventHandler(RemoteFwUploadComplete);
                bwRemoteFwUpload.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(OnRemoteFwUploadProgress);
                bwRemoteFwUpload.RunWorkerAsync();
                Log(LogLevel.DEBUG, "FW update worker started");
            }

        }
        #endregion // REMOTE FW UPLOADS

        #region REMOTE WAVE FILE UPLOADS

        /// <summary>
        /// Streams m_waveFile to m_waveFileUploadDevice as numbered WAVE_TRANSFER packets of up to
        /// WaveDataSize bytes, and waits 900 ms for a command packet after each one. Each packet
        /// carries its byte count, a 16-bit byte sum and the ASCII file name. The worker raises
        /// OnWaveFileUploadResult itself on every exit path, which is why WaveUploadComplete is
        /// empty.
        /// </summary>
        private void WaveUploadWorker(object sender, DoWorkEventArgs e)
        {
            GenericPkt pkt = new GenericPkt();
            WaveFileData waveData = new WaveFileData();
            // packetchecksum restarts at 0 for each packet and wraps at 16 bits; datachecksum runs
            // across the whole file.
            ushort datachecksum = 0;
            ushort packetchecksum = 0;
            ushort packgetcount = 0;
            ushort curpacket = 0;
            // retries allows five resends of one packet: six consecutive missed acknowledgements
            // fail the upload, and every acknowledgement restores the count to 5.
            int retries = 5;
            ushort dc;
            uint count = 0;
            uint i = 0;
            bool toggle = true;
            bool done = false;
            bwWaveFileUpload.ReportProgress(0);

            // This ends as the number of the last packet, counted from 0. If WaveDataSize() is
            // 256, 1000 bytes gives 3, raised to 4 by the check below and lowered to 3, so
            // packets 0 to 3 go out.
            packgetcount = (ushort)(m_waveFile.Length / waveData.WaveDataSize());

            if (m_waveFile.Length > (packgetcount * waveData.WaveDataSize()))
            {
                packgetcount++;
            }
            packgetcount--;

            curpacket = 0;
            pkt.pktPreamble.destDevice = m_waveFileUploadDevice;
            pkt.pktPreamble.destSerial = (uint)(GetDeviceSerial(m_waveFileUploadDevice));
            pkt.pktPreamble.blockLength = waveData.BlockSize();
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_WAVE_TRANSFER;
            // totalPackets carries the last packet index rather than the count; in the 1000-byte
            // example it is 3.
            waveData.totalPackets = packgetcount;

            // The name is written into the fileName buffer once, and it rides in every packet
            // because waveData is reused.
            byte[] fn = System.Text.Encoding.ASCII.GetBytes(m_waveFileName);
            for (int fnc = 0; fnc < fn.Length; fnc++)
            {
                waveData.fileName[fnc] = fn[fnc];
            }

            toggle = true;
            i = 0;
            while (!done)
            {
                dc = 0;
                packetchecksum = 0;
                // expectMorePackets is 0 only on the packet whose number equals the last index.
                pkt.pktPreamble.expectMorePackets = (ushort)((curpacket == packgetcount) ? 0 : 1);
                waveData.packetNumber = curpacket;
                // i is the file offset and persists across packets, while count is the slot in
                // this packet. The final packet may be short, so dataCount tells the receiver how
                // many bytes are valid; slots past it keep bytes from the previous packet.
                for (count = 0; i < m_waveFile.Length && count < waveData.WaveDataSize(); count++, i++)
                {
                    packetchecksum += m_waveFile[i];

                    datachecksum += m_waveFile[i];
                    dc++;
                    waveData.waveData[count] = m_waveFile[i];


                    if (i >= m_waveFile.Length)
                    {
                        done = true;
                    }
                }
                waveData.dataCount = dc;
                waveData.waveChecksum = packetchecksum;
                pkt.block = waveData.ToByteArray();

                // Only the first packet is sent without release and followed by a 2000 ms transmit
                // wait; later packets use SendPacket's default arguments.
                if (toggle == true)
                {
                    toggle = false;
                    SendPacket(ref pkt, false); // don't release
                    WaitForTxPacket(2000);
                }
                else
                {
                    SendPacket(ref pkt);
                }

                if (WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, m_waveFileUploadDevice, 900) == false)
                {
                    Log(LogLevel.DEBUG, "Failed to recieve wave data ack " + curpacket.ToString());
                    // Rewinding i by dc makes the next pass rebuild the same packet under the same
                    // packet number.
                    i -= dc;
                    if (retries-- <= 0)
                    {
                        e.Result = 0;
                        Log(LogLevel.DEBUG, "Wave File Upload Failed. Code: " + e.Result.ToString());
                        OnWaveFileUploadResult(new WaveFileUploadArgs(WaveFileUploadResults.FAIL));
                        return;
                    }
                }
                else
                {
                    // An acknowledgement resets retries and advances the packet number. Once the
                    // number passes the last index, the upload reports 100, raises SUCCESS and
                    // returns.
                    retries = 5;
                    curpacket++;
                    if (packgetcount < curpacket)
                    {
                        done = true;
                        bwWaveFileUpload.ReportProgress(100);
                        e.Result = 100;
                        Log(LogLevel.DEBUG, "Wave File Upload Successful.");
                        OnWaveFileUploadResult(new WaveFileUploadArgs(WaveFileUploadResults.SUCCESS));
                        return;
                    }

                }



                // Progress is computed in 64-bit arithmetic from the offset i, which has already
                // been rewound after a missed acknowledgement. For example, 512 of 1000 bytes
                // gives 51.
                m_waveFileUploadProgress = (int)((i * 100L) / m_waveFile.Length);
                bwWaveFileUpload.ReportProgress(m_waveFileUploadProgress);
            }


            bwWaveFileUpload.ReportProgress(100);
            // Reached only if the loop exits through done without taking the success return; it
            // reports code -1 and raises FAIL.
            e.Result = -1;
            Log(LogLevel.DEBUG, "Wave File Upload Failed. Code: " + e.Result.ToString());
            OnWaveFileUploadResult(new WaveFileUploadArgs(WaveFileUploadResults.FAIL));
            return;
        }
        /// <summary>
        /// Left empty because WaveUploadWorker raises the result event itself before it returns.
        /// </summary>
        private void WaveUploadComplete(object sender, RunWorkerCompletedEventArgs e)
        {
        }
        /// <summary>
        /// Starts only when no wave worker is busy. It sets m_waveFileUploadDevice (the camera by
        /// default) before RunWorkerAsync so the worker reads the chosen target, and it expects
        /// m_waveFile and m_waveFileName to be set already.
        /// </summary>
        private void StartWaveUploadWorker(Protocol.DeviceType device = DeviceType.PRO_FC250_CAMERA_DEVICE)
        {
            if (bwWaveFileUpload == null || bwWaveFileUpload.IsBusy == false)
            {
                m_waveFileUploadDevice = device;
                bwWaveFileUpload = new System.ComponentModel.BackgroundWorker();
                bwWaveFileUpload.WorkerReportsProgress = true;
                bwWaveFileUpload.DoWork += new DoWorkEventHandler(WaveUploadWorker);
                bwWaveFileUpload.RunWorkerCompleted += new RunWorkerCompletedEventHandler(WaveUploadComplete);
                bwWaveFileUpload.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(OnWaveFileUploadProgress);
                bwWaveFileUpload.RunWorkerAsync();
                Log(LogLevel.DEBUG, "Wave File Upload worker started");
            }
            else
            {
                Log(LogLevel.DEBUG, "Wave File Upload already in progress!");
            }

        }
        #endregion // REMOTE WAVE FILE UPLOADS


        #region LOG DOWNLOAD
        private void StartLogMonitorWorker()
        {
            // Unlike the other workers, this one is created once and reused, so its handlers are
            // attached a single time.
            if (bwLogDownloadMonitor == null)
            {
                bwLogDownloadMonitor = new System.ComponentModel.BackgroundWorker();
                bwLogDownloadMonitor.WorkerReportsProgress = true;
                bwLogDownloadMonitor.WorkerSupportsCancellation = true;
                bwLogDownloadMonitor.DoWork += new DoWorkEventHandler(LogDownloadMonitor);
                bwLogDownloadMonitor.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(OnLogDownloadProgress);
                bwLogDownloadMonitor.RunWorkerCompleted += new RunWorkerCompletedEventHandler(LogMonitorWorkerComplete);
            }

            // A call while the monitor is running requests cancellation instead of starting a
            // second run. LogMonitorWorkerComplete then sees Cancelled and calls back here, where
            // IsBusy is false, so the net effect is a restart.
            if (bwLogDownloadMonitor.IsBusy == true)
            {
                bwLogDownloadMonitor.CancelAsync();
            }
            else
            {
                Log(LogLevel.DEBUG, "Log Worker started");
                bwLogDownloadMonitor.RunWorkerAsync();
            }

        }
        /// <summary>
        /// Cancelled is true only when LogDownloadMonitor set e.Cancel, and that path restarts the
        /// monitor. Otherwise e.Result must hold an int, which is cast onto LogDownloadResults and
        /// passed to OnLogDownloadResult.
        /// </summary>
        private void LogMonitorWorkerComplete(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e != null)
            {
                if (e.Cancelled == true)
                {
                    Log(LogLevel.DEBUG, "Log Worker restarted");
                    StartLogMonitorWorker();
                    return;
                }
                else
                {
                    OnLogDownloadResult(new LogDownloadArgs((LogDownloadResults)(System.Int32)e.Result));
                }

            }
            Log(LogLevel.DEBUG, "Log Worker ended");
        }
        #endregion // LOG DOWNLOAD

        #region CONFIGURATION SYSTEM


        #endregion

        #region DEBUG PRINT
       
        public void SetLogLevel(LogLevel level)
        {
            // Stores the requested level in m_logLevel.
            m_logLevel = level;
        }
        /// <summary>
        /// Logs ret after the optional prefix text and hands it back unchanged, so a caller can log
        /// and return a code in one expression, for example return LogReturn(-1, "Open").
        /// </summary>
        public Int32 LogReturn(Int32 ret, String log = "")
        {
            Log(LogLevel.DEBUG, log + " return code: " + ret.ToString());
            return ret;
        }

        #endregion
    }
}
