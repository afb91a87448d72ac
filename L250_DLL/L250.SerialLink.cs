/*
 * Connects to the L250 hardware through FTDI USB-serial adapters, probes each candidate for a
 * responding device, and parses the received byte stream into packets. FtdiConnect walks the FTDI
 * device list, opens and configures a matching adapter, and calls SearchForDevice. SearchForDevice
 * sends a short write and polls ReadData under a timer until m_continueProcessing is cleared; once
 * a device is detected, a high-priority background thread takes over reading on driver events.
 * Every received byte goes through ProcessData, a state machine that assembles m_buildPkt field by
 * field and calls ProcessPacket only after the check value and ETX match. The shared m_ftdiDevice
 * handle, the m_continueProcessing flag and the parser fields (m_protocolState, calculatedCrc,
 * value, expectedBytes, blockIndex) tie these steps together.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Timers;

using FTD2XX_NET;
using System.Diagnostics.Eventing.Reader;

namespace L250_DLL
{
    public partial class L250
    {
        /// <summary>
        /// Lists the COM port names of attached FTDI adapters that pass the filter and appends them
        /// to portsFound. Returns -1 if the device count can't be read, -2 if there are no FTDI
        /// devices, -3 if the device list fails, 1 if portsFound holds at least one entry
        /// afterward, and 0 otherwise.
        /// </summary>
        public int GetAvailablePorts(ref List<string> portsFound, bool vmsService = false, bool showAllPorts = false)
        {
            FTDI.FT_STATUS ftStatus = FTDI.FT_STATUS.FT_OK;
            UInt32 cDevCount = 0;
            // A local handle used only for probing, so the connection handle m_ftdiDevice is left
            // untouched.
            FTDI ftdiDevice = new FTDI();

            ftStatus = ftdiDevice.GetNumberOfDevices(ref cDevCount);

            if(ftStatus != FTDI.FT_STATUS.FT_OK)
            {
                return -1;
            }

            // cDevCount is unsigned, so this branch is taken only when it is exactly zero.
            if (cDevCount <= 0)
            {
                return -2;
            }

            FTDI.FT_DEVICE_INFO_NODE[] ftDevice = new FTDI.FT_DEVICE_INFO_NODE[cDevCount];
            if (ftdiDevice.GetDeviceList(ftDevice) != FTDI.FT_STATUS.FT_OK)
            {
                return -3;
            }

            for (int i = 0; i < cDevCount; i++)
            {
                // With showAllPorts every adapter is listed. Otherwise a normal scan keeps
                // adapters described as "LS ASIM A" or with ID FTDI_FT2322D_ID, and a vmsService
                // scan keeps only adapters with ID FTDI_FT232R_ID.
                if (showAllPorts ||
                    (!vmsService && ((ftDevice[i].Description == "LS ASIM A") || (ftDevice[i].ID == FTDI_FT2322D_ID))) ||
                    (vmsService && ftDevice[i].ID == FTDI_FT232R_ID))
                {
                    // Each adapter must be opened to read its COM port name; adapters that fail to
                    // open are skipped without an error code.
                    if (ftdiDevice.OpenBySerialNumber(ftDevice[i].SerialNumber) == FTDI.FT_STATUS.FT_OK)
                    {
                        System.Text.StringBuilder device = new System.Text.StringBuilder();
                        string tCom;
                        ftdiDevice.GetCOMPort(out tCom);
                        device.Append(tCom);
                        // Closing right after the query leaves the port free for FtdiConnect or
                        // another program to open.
                        ftdiDevice.Close();
                        portsFound.Add(device.ToString());
                    }
                }
            }

            // The count includes any entries the caller passed in, so a pre-filled list yields 1
            // even when this scan adds nothing.
            if (portsFound.Count > 0)
            {
                return 1;       //Found at least one L250A device.
            }

            return 0;           //Found no L250A devices.
        }
        
        /// <summary>
        /// Reports the COM port of the currently held handle, or an empty string when the driver
        /// query fails, for example when no port is open.
        /// </summary>
        public string GetCurrentComPort()
        {
            string port;

            if (m_ftdiDevice.GetCOMPort(out port) == FTDI.FT_STATUS.FT_OK)
            {
                return port;
            }

            return "";
        }

        /// <summary>
        /// Opens the first matching FTDI adapter on which SearchForDevice finds a responding device
        /// and leaves it open in m_ftdiDevice. A non-empty comPort restricts the search to the
        /// adapter with that COM name, compared case-insensitively. Returns 1 on success, 0 when no
        /// candidate responded, and negative codes for driver failures; -6 is used for both baud
        /// and latency failures. Every exit goes through LogReturn.
        /// </summary>
        private int FtdiConnect(string comPort, bool vmsOnly = false, bool allPorts = false)
        {
            FTDI.FT_STATUS ftStatus = FTDI.FT_STATUS.FT_OK;
            UInt32 cDevCount = 0;
            // Replaces any previous handle object, so each connection attempt starts from a fresh
            // FTDI instance.
            m_ftdiDevice = new FTDI();

            ftStatus = m_ftdiDevice.GetNumberOfDevices(ref cDevCount);

            if (ftStatus != FTDI.FT_STATUS.FT_OK)
            {
                return LogReturn(-1, "FTDI: Failed to read device count.");
            }

            if (cDevCount <= 0)
            {
                return LogReturn(-2, "FTDI: Failed to find devices.");
            }

            FTDI.FT_DEVICE_INFO_NODE[] ftDevice = new FTDI.FT_DEVICE_INFO_NODE[cDevCount];
            if (m_ftdiDevice.GetDeviceList(ftDevice) != FTDI.FT_STATUS.FT_OK)
            {
                return LogReturn(-3,"FTDI: Failed to generate device list.");
            }
            for (int i = 0; i < cDevCount; i++)
            {
                // Descriptions of zero length are skipped before the last character is indexed,
                // which would otherwise throw.
                if (ftDevice[i].Description.Length > 0)
                {
                    char t = ftDevice[i].Description[ftDevice[i].Description.Length - 1];
                    // In a normal search an adapter qualifies when its description ends in 'A'
                    // (for example "LS ASIM A"); a VMS search uses the FT232R ID instead, and
                    // allPorts accepts every adapter.
                    if (allPorts || (!vmsOnly && t == 'A') || (vmsOnly && ftDevice[i].ID == FTDI_FT232R_ID))
                    {
                        // Reading the COM name needs the adapter open, so it is opened, queried
                        // and closed here, then reopened below only if the name matches.
                        if (!string.IsNullOrEmpty(comPort))
                        {
                            ftStatus = m_ftdiDevice.OpenBySerialNumber(ftDevice[i].SerialNumber);
                            if (ftStatus == FTDI.FT_STATUS.FT_OK)
                            {
                                m_ftdiDevice.GetCOMPort(out string tCom);
                                m_ftdiDevice.Close();

                                if (!string.Equals(tCom, comPort, StringComparison.OrdinalIgnoreCase))
                                {
                                    continue;
                                }
                            }
                            else
                            {
                                // A candidate that can't be opened during the COM-name check ends
                                // the whole search with -4 rather than moving on to the next
                                // adapter.
                                return LogReturn(-4,
                                    $"FTDI: Failed to open {ftDevice[i].SerialNumber} while checking for {comPort}. Status: {ftStatus.ToString()}");
                            }
                        }

                        //Open the port which the requested device is connected to.
                        if (m_ftdiDevice.OpenBySerialNumber(ftDevice[i].SerialNumber) != FTDI.FT_STATUS.FT_OK)
                        {
                            return LogReturn(-5,
                                "FTDI: Failed to open com port " + ftDevice[i].SerialNumber.ToString());
                        }

                        // Discards anything left in the driver's receive and transmit buffers so
                        // stale bytes don't reach the parser during the probe.
                        m_ftdiDevice.Purge((uint)(FTDI.FT_PURGE.FT_PURGE_RX | FTDI.FT_PURGE.FT_PURGE_TX));
                        // Adapters described exactly as "LS ASIM A" run at 937500 baud; all other
                        // matching adapters use 115200.
                        UInt32 baud = 115200;
                        if (ftDevice[i].Description == "LS ASIM A")
                        {
                            baud = 937500;
                        }

                        if (m_ftdiDevice.SetBaudRate(baud) != FTDI.FT_STATUS.FT_OK)
                        {
                            return LogReturn(-6, "FTDI: Failed to set BAUD");
                        }

                        // In FTD2XX, stop bits 0 and parity 0 select one stop bit and no parity,
                        // giving 8N1 framing.
                        if (m_ftdiDevice.SetDataCharacteristics(8, 0, 0) != FTDI.FT_STATUS.FT_OK)
                        {
                            return LogReturn(-7, "FTDI: Failed to set com settings.");
                        }

                        // Latency timer of 16 ms: how long the chip holds a partly filled receive
                        // buffer before handing it to the host.
                        if (m_ftdiDevice.SetLatency(16) != FTDI.FT_STATUS.FT_OK)
                        {
                            return LogReturn(-6, "FTDI: Failed to set latency.");
                        }

                        // On success the port stays open and the reader thread is already running,
                        // so nothing here closes it.
                        if (SearchForDevice(vmsOnly))
                        {
                            m_ftdiDevice.GetCOMPort(out string tCom);

                            return LogReturn(1, "FTDI: Found device on " + tCom + "(" + ftDevice[i].Description + ") at BAUD: " + baud);
                        }

                        //device not found on this channel. continue searching the next one.
                        m_ftdiDevice.GetCOMPort(out string curCommPort);
                        Log(LogLevel.DEBUG,
                            "FTDI: No device found on " + curCommPort + "(" + ftDevice[i].Description + ") at BAUD: " + baud);

                        // Closed before moving on so the next candidate can be opened on the same
                        // handle object.
                        m_ftdiDevice.Close();
                    }
                }
            }

            // Reached when every candidate was filtered out, had a different COM name, or did not
            // answer.
            return LogReturn(0, "FTDI: No devices found");
        }
        
        /// <summary>
        /// Decides whether a device answers on the open port. It writes a few bytes, then polls
        /// ReadData on this thread until the connecting timer clears m_continueProcessing, and
        /// checks m_deviceDetected, which is set while received packets are processed. A normal
        /// search that gets no answer starts mastering and listens a second time for 2 seconds; a
        /// VMS search gets only the first, 3 second window.
        /// </summary>
        private bool SearchForDevice(bool vmsOnly = false)
        {
            UInt32 numBytesWritten = 0;
            byte[] dummyBytes = { 0x01, 0x02, 0x03, 0x04, 0x05 };       //Send 5 bytes to start a transmission.

            // The write result and byte count aren't checked; a reply is judged only by what the
            // parser sees.
            m_ftdiDevice.Write(dummyBytes, dummyBytes.Length, ref numBytesWritten);

            // A new timer is created on every call, and its TimeoutElapsed handler is what ends
            // the polling loop in ReadData(true).
            connectingTimer = new System.Timers.Timer(vmsOnly ? 3000 : 1000);
            connectingTimer.Elapsed += TimeoutElapsed;
            connectingTimer.Enabled = true;
            connectingTimer.Start();

            // Must be true before ReadData(true), or the polling loop would run only once.
            m_continueProcessing = true;
            ReadData(true);

            if (m_deviceDetected)
            {
                // Stops the timer so it can't clear m_continueProcessing after the background
                // reader starts, which would end ReadDataThread's loop.
                connectingTimer.Enabled = false;
                m_continueProcessing = true;
                StartReadDataThread();

                // Mastering starts only when the detected link is VMS or ISAM; a VMS search that
                // detected anything else returns false.
                if (vmsInfo.isConnected || isamInfo.isConnected)
                {
                    StartMastering();
                }
                else if (vmsOnly)
                {
                    return false;
                }
                
                return true;
            }
            else if(!vmsOnly)
            {
                // With no answer to the plain write, the host starts mastering and listens again
                // on the same timer.
                StartMastering();

                connectingTimer.Interval = 2000;                //Reset timer to 2 seconds. We need the master function to have time to reply.
                connectingTimer.Enabled = true;
                connectingTimer.Start();
                m_continueProcessing = true;
                m_continueMaster = true;
                ReadData(true);

                if (m_deviceDetected)
                {
                    connectingTimer.Enabled = false;
                    m_continueProcessing = true;
                    StartReadDataThread();
                    return true;
                }
                else
                {
                    // A failed normal search closes the port here before returning false.
                    m_ftdiDevice.Close();
                    return false;
                }
            }

            // A VMS search with no detection returns false with the port still open; FtdiConnect
            // closes it.
            return false;
        }

        /// <summary>
        /// Polls the handset, camera and RTU in turn, each only while its info reports it
        /// disconnected, by sending a status-read command followed by an empty slave-speak packet
        /// to the same device. Does nothing while a VMS or ISAM link is connected. Each send is
        /// followed by WaitForTxPacket(2000), so the packets go out one after another.
        /// </summary>
        public void ScanForAllDevices()
        {
            if (vmsInfo.isConnected || isamInfo.isConnected)
            {
                return;
            }

            if (!handsetInfo.isConnected)
            {
                SendCommand(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, false,
                    0, 0, 0, true, true);

                WaitForTxPacket(2000);

                //Send slave speak.
                Protocol.GenericPkt pkt = new Protocol.GenericPkt();
                pkt.pktPreamble.destDevice = Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE;
                pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_SLAVE_SPEAK;
                pkt.pktPreamble.expectMorePackets = 0;
                // blockLength 0 sends the packet with an empty payload.
                pkt.pktPreamble.blockLength = 0;
                SendPacket(ref pkt, true);

                WaitForTxPacket(2000);
            }

            if (!cameraInfo.isConnected)
            {
                SendCommand(Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, false,
                    0, 0, 0, true, true);

                WaitForTxPacket(2000);

                //Send slave speak.
                Protocol.GenericPkt pkt = new Protocol.GenericPkt();
                pkt.pktPreamble.destDevice = Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE;
                pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_SLAVE_SPEAK;
                pkt.pktPreamble.expectMorePackets = 0;
                pkt.pktPreamble.blockLength = 0;
                SendPacket(ref pkt, true);

                WaitForTxPacket(2000);
            }

            if (!rtuInfo.isConnected)
            {
                SendCommand(Protocol.DeviceType.PRO_FC250_RTU_DEVICE, Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, false,
                    0, 0, 0, true, true);

                WaitForTxPacket(2000);

                //Send slave speak.
                Protocol.GenericPkt pkt = new Protocol.GenericPkt();
                pkt.pktPreamble.destDevice = Protocol.DeviceType.PRO_FC250_RTU_DEVICE;
                pkt.pktPreamble.pktType = Protocol.PacketType.PRO_PKT_TYPE_SLAVE_SPEAK;
                pkt.pktPreamble.expectMorePackets = 0;
                pkt.pktPreamble.blockLength = 0;
                SendPacket(ref pkt, true);

                WaitForTxPacket(2000);
            }
        }

        /// <summary>
        /// Starts ReadDataThread unless a live reader thread already exists, so repeated calls
        /// don't put a second reader on the same handle.
        /// </summary>
        private void StartReadDataThread()
        {
            if (m_thrdReadData != null && m_thrdReadData.IsAlive)
            {
                return;
            }

            m_thrdReadData = new Thread(ReadDataThread);
            m_thrdReadData.Name = "Read Data Thread";
            // Highest priority lets the reader run ahead of normal threads when data arrives.
            m_thrdReadData.Priority = ThreadPriority.Highest;
            m_thrdReadData.Start();
            // Busy-waits until the thread reports alive, so the caller returns only after the
            // reader has started.
            do { } while (!m_thrdReadData.IsAlive);
        }
        #region BackgroundWorkers
        /// <summary>
        /// Runs on a timer thread when the connecting window ends; clearing m_continueProcessing is
        /// what makes the polling loop in ReadData(true) exit.
        /// </summary>
        private void TimeoutElapsed(Object sender, ElapsedEventArgs e)
        {
            m_continueProcessing = false;
            connectingTimer.Stop();
            connectingTimer.Enabled = false;
        }

        /// <summary>
        /// Sleeps on a driver event and dispatches line-status or receive events until
        /// m_continueProcessing is cleared or m_forceShutdown is set.
        /// </summary>
        private void ReadDataThread()
        {
            UInt32 eventType = 0;

            // Created signalled, so the first WaitOne returns at once and the loop checks the
            // event type immediately.
            ftdiHandler = new EventWaitHandle(true, EventResetMode.AutoReset);
            m_ftdiDevice.SetEventNotification(FTDI.FT_EVENTS.FT_EVENT_RXCHAR | FTDI.FT_EVENTS.FT_EVENT_LINE_STATUS, ftdiHandler);
            do
            {
                // The 1 second timeout lets the loop re-check its exit flags even when no event
                // arrives.
                ftdiHandler.WaitOne(1000);
                
                if (m_ftdiDevice.GetEventType(ref eventType) == FTDI.FT_STATUS.FT_OK)
                {
                    // Line status is checked first; when both bits are set, only ProcessLineStatus
                    // runs in this pass.
                    if ((eventType & (UInt32)FTDI.FT_EVENTS.FT_EVENT_LINE_STATUS) == (UInt32)FTDI.FT_EVENTS.FT_EVENT_LINE_STATUS)
                    {
                        ProcessLineStatus();
                    }
                    else if ((eventType & (UInt32)FTDI.FT_EVENTS.FT_EVENT_RXCHAR) == (UInt32)FTDI.FT_EVENTS.FT_EVENT_RXCHAR)
                    {
                        ReadData();
                    }
                }
            } while (m_continueProcessing && !m_forceShutdown);
        }
        #endregion
        
        /// <summary>
        /// Drains the bytes waiting in the driver into ProcessData. With searching true it repeats
        /// every 5 ms until m_continueProcessing is cleared; otherwise it makes one draining pass
        /// and returns.
        /// </summary>
        private void ReadData(bool searching = false)
        {
            byte[] bytes2read = new byte[4096];
            UInt32 numBytesInDriver = 0;
            UInt32 numBytesRead = 0;
            do
            {
                if (m_ftdiDevice.GetRxBytesAvailable(ref numBytesInDriver) == FTDI.FT_STATUS.FT_OK)
                {
                    while (numBytesInDriver > 0)
                    {
                        // Reads at most the buffer size per call; for example, 5000 waiting bytes
                        // are read as 4096 and then 904.
                        UInt32 requested = Math.Min(numBytesInDriver, (UInt32)bytes2read.Length);
                        if (m_ftdiDevice.Read(bytes2read, requested, ref numBytesRead) == FTDI.FT_STATUS.FT_OK)
                        {
                            if (numBytesRead > 0)
                            {
                                // Raw bytes are passed to listeners before parsing, in the order
                                // they were read.
                                if (RawDataEnabled)
                                {
                                    OnRawDataReceived(bytes2read, (int)numBytesRead, true);
                                }

                                for (int i = 0; i < numBytesRead; i++)
                                {
                                    ProcessData(bytes2read[i]);
                                }
                            }
                        }

                        // Re-queries the driver so bytes arriving during parsing are read in the
                        // same pass; a failed query ends the inner loop.
                        if (m_ftdiDevice.GetRxBytesAvailable(ref numBytesInDriver) != FTDI.FT_STATUS.FT_OK)
                        {
                            break;
                        }
                    }
                }

                if (searching)
                {
                    Thread.Sleep(5);
                }
            } while (searching && m_continueProcessing);
        }

        /// <summary>
        /// Counts and logs a single line error. The switch matches the whole status byte, so a
        /// status with more than one error bit set matches no case and is not counted. Overrun,
        /// framing and break errors purge the driver buffers; parity errors are only counted.
        /// </summary>
        private void ProcessLineStatus()
        {
            byte lineStatus = 0;

            if (m_ftdiDevice.GetLineStatus(ref lineStatus) == FTDI.FT_STATUS.FT_OK)
            {
                switch (lineStatus)
                {
                    case (byte)FTDI.FT_LINE_STATUS.OVERRUN_ERROR:
                        Log(LogLevel.DEBUG, "FTDI: Line Error: overrun.");
                        packetStats.errorOverrun++;
                        PurgeFtdi();
                        break;
                    case (byte)FTDI.FT_LINE_STATUS.PARITY_ERROR:
                        Log(LogLevel.DEBUG, "FTDI: Line Error: parity.");
                        packetStats.errorParity++;
                        break;
                    case (byte)FTDI.FT_LINE_STATUS.FRAMING_ERROR:
                        Log(LogLevel.DEBUG, "FTDI: Line Error: framing.");
                        packetStats.errorFraming++;
                        PurgeFtdi();
                        break;
                    case (byte)FTDI.FT_LINE_STATUS.BREAK_INTERRUPT:
                        Log(LogLevel.DEBUG, "FTDI: Line Error: break interrupt.");
                        packetStats.breakInterrupt++;
                        PurgeFtdi();
                        break;
                }
            }
        }

        /// <summary>
        /// Stops the driver's receive task, discards both buffers, then restarts the task. Stop and
        /// restart are each retried until they report FT_OK, with no delay and no limit.
        /// </summary>
        private void PurgeFtdi()
        {
            FTDI.FT_STATUS ftStatus;
            do
            {
                ftStatus = m_ftdiDevice.StopInTask();
            } while (ftStatus != FTDI.FT_STATUS.FT_OK);

            ftStatus = m_ftdiDevice.Purge((uint)(FTDI.FT_PURGE.FT_PURGE_RX | FTDI.FT_PURGE.FT_PURGE_TX));

            do
            {
                ftStatus = m_ftdiDevice.RestartInTask();
            } while (ftStatus != FTDI.FT_STATUS.FT_OK);
        }

        /// <summary>
        /// Feeds one byte into the packet state machine, building m_buildPkt in place across calls.
        /// Multi-byte fields arrive low byte first. Each byte from the first magic byte through the
        /// last payload byte is added to calculatedCrc, and that sum is compared with the received
        /// 16-bit check value; bad magic bytes, a packet type outside 3 to 102, a block length over
        /// 1200, a check mismatch or a missing ETX drop the packet and return to STX hunting.
        /// </summary>
        private void ProcessData(byte c)
        {
            // The sum leaves out STX and the check bytes themselves; STX resets it to 0.
            if (m_protocolState != Protocol.ProtocolState.PRO_EXPECTING_STX && 
                m_protocolState != Protocol.ProtocolState.PRO_EXPECTING_CRC)
            {
                calculatedCrc += c;
            }

            switch (m_protocolState)
            {
                case Protocol.ProtocolState.PRO_EXPECTING_STX:
                    // While hunting for STX, a stray byte equal to MAGIC_NUM_13 is dropped without
                    // counting an STX error.
                    if (c == Protocol.STX)
                    {
                        calculatedCrc = 0;
                        m_buildPkt.pktPreamble.stx = c;

                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_MAGIC_NUMBER_13;
                    }
                    else if (c != Protocol.MAGIC_NUM_13)
                    {
                        (packetStats.errorStx)++;

                        Log(LogLevel.DETAILED, "Protocol Error: STX. Rx: 0x" + c.ToString("X2"));
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_MAGIC_NUMBER_13:
                    if (c == Protocol.MAGIC_NUM_13)
                    {
                        m_buildPkt.pktPreamble.magicNumber = (UInt16)c;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_MAGIC_NUMBER_C6;
                    }
                    else if (c == Protocol.STX)
                    {
                        // A repeated STX restarts the frame: the sum, which just had the STX added
                        // above, is cleared again and the parser still waits for the first magic
                        // byte.
                        calculatedCrc = 0;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_MAGIC_NUMBER_13;
                    }
                    else
                    {
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                        (packetStats.errorMagNum)++;
                        Log(LogLevel.DETAILED, "Protocol Error: Magic Number(0x13). Rx: 0x" + c.ToString("X2"));
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_MAGIC_NUMBER_C6:
                    if (c == Protocol.MAGIC_NUM_C6)
                    {
                        // The second magic byte goes into the high byte, above the first.
                        m_buildPkt.pktPreamble.magicNumber = (UInt16)((c << 8) + m_buildPkt.pktPreamble.magicNumber);
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_PACKET_TYPE;
                    }
                    else
                    {
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                        (packetStats.errorMagNum)++;
                        Log(LogLevel.DETAILED, "Protocol Error: Magic Number(0xC6). Rx: 0x" + c.ToString("X2"));
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_PACKET_TYPE:
                    // Only packet types 3 to 102 inclusive are accepted; anything else restarts
                    // the hunt for STX.
                    if (c > 2 && c < 103)
                    {
                        m_buildPkt.pktPreamble.pktType = (Protocol.PacketType)c;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_SRC_DEVICE_TYPE;
                    }
                    else
                    {
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                        (packetStats.errorPktType)++;
                        Log(LogLevel.DETAILED, "Protocol Error: Packet Type. Rx: 0x" + c.ToString("X2"));
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_SRC_DEVICE_TYPE:
                    if (c <= 255)
                    {
                        m_buildPkt.pktPreamble.sourceDevice = (Protocol.DeviceType)c;
                        // The source serial that follows is four bytes, low byte first.
                        expectedBytes = 4;
                        value = 0;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_SRC_ADDR;
                    }
                    else
                    {
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                        (packetStats.errorSourceDevice)++;
                        Log(LogLevel.DETAILED, "Protocol Error: Source Device. Rx: 0x" + c.ToString("X2"));
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_SRC_ADDR:
                    // Each byte enters at the top while earlier bytes move down, giving
                    // little-endian order: bytes 0x11, 0x22, 0x33, 0x44 give 0x22110000 after two
                    // steps and 0x44332211 after four.
                    value = (UInt32)((value >> 8) +  (c << 24));
                    if (--expectedBytes == 0)
                    {
                        m_buildPkt.pktPreamble.sourceSerial = value;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_DEST_DEVICE_TYPE;
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_DEST_DEVICE_TYPE:
                    if (c <= 255)
                    {
                        m_buildPkt.pktPreamble.destDevice = (Protocol.DeviceType)c;
                        expectedBytes = 4;
                        value = 0;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_DEST_ADDR;
                    }
                    else
                    {
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                        (packetStats.errorDestDevice)++;
                        Log(LogLevel.DETAILED, "Protocol Error: Dest Device. Rx: 0x" + c.ToString("X2"));
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_DEST_ADDR:
                    value = (UInt32)((value >> 8) + (c << 24));
                    if (--expectedBytes == 0)
                    {
                        m_buildPkt.pktPreamble.destSerial = value;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_PACKET_NUMBER;
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_PACKET_NUMBER:
                    // The packet number is a single byte.
                    m_buildPkt.pktPreamble.pktNumber = c;
                    // The firmware version, more-packets field and block length that follow are
                    // each two bytes, low byte first.
                    expectedBytes = 2;
                    value = 0;
                    m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_FIRMWARE_VERSION;
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_FIRMWARE_VERSION:
                    // The 2-byte form of the same scheme: bytes 0x34 then 0x12 give 0x3400 and
                    // then 0x0034 + 0x1200 = 0x1234.
                    value = (UInt32)((value >> 8) + (c << 8));
                    if (--expectedBytes == 0)
                    {
                        m_buildPkt.pktPreamble.fwVersion = (UInt16)value;
                        expectedBytes = 2;
                        value = 0;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_MORE_PACKETS;
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_MORE_PACKETS:
                    value = (UInt32)((value >> 8) + (c<<8));
                    if (--expectedBytes == 0)
                    {
                        m_buildPkt.pktPreamble.expectMorePackets = (UInt16)value;
                        expectedBytes = 2;
                        value = 0;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_BLOCK_LENGTH;
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_BLOCK_LENGTH:
                    value = (UInt32)((value >> 8) + (c << 8));
                    if (--expectedBytes == 0)
                    {
                        m_buildPkt.pktPreamble.blockLength = (UInt16)value;
                        // A zero block length skips the payload state and goes straight to the
                        // check bytes.
                        if (value > 0)
                        {
                            // Block lengths above 1200 are rejected; the parser logs and returns
                            // to STX hunting without counting a statistic.
                            if (m_buildPkt.pktPreamble.blockLength > 1200)
                            {
                                m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                                Log(LogLevel.DETAILED,
                                    "Protocol Error: Block Size too large. Rx: " + m_buildPkt.pktPreamble.blockLength
                                        .ToString());
                            }
                            else
                            {
                                blockIndex = 0;
                                m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_BLOCK;
                            }
                        }
                        else
                        {
                            expectedBytes = 2;
                            value = 0;
                            m_buildPkt.crc = 0;
                            m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_CRC;
                        }
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_BLOCK:
                    // blockIndex counts payload bytes stored by position and reaches blockLength
                    // exactly when the payload is complete.
                    m_buildPkt.SetByteAtIndex(c, blockIndex++);
                    if (blockIndex >= m_buildPkt.pktPreamble.blockLength)
                    {
                        expectedBytes = 2;
                        value = 0;
                        m_buildPkt.crc = 0;
                        m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_CRC;
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_CRC:
                    value = (UInt32)((value >> 8) + (c << 8));
                    if (--expectedBytes == 0)
                    {
                        m_buildPkt.crc = (UInt16)value;
                        // A mismatch counts errorCrc and discards the packet without waiting for
                        // ETX.
                        if (calculatedCrc != m_buildPkt.crc)
                        {
                            m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                            packetStats.errorCrc++;
                            Log(LogLevel.DETAILED,
                                "Protocol Error: CRC. Rx: 0x" + m_buildPkt.crc.ToString("X4"));
                        }
                        else
                        {
                            m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_ETX;
                        }
                    }
                    break;
                case Protocol.ProtocolState.PRO_EXPECTING_ETX:
                    // After a matching check value, only a following ETX makes the packet good;
                    // either way the parser then returns to STX hunting.
                    if (c != Protocol.ETX)
                    {
                        (packetStats.errorEtx)++;
                        Log(LogLevel.DETAILED, "Protocol Error: ETX. Rx: 0x" + c.ToString("X2"));
                    }
                    else
                    {
                        (packetStats.goodPkts)++;
                        // ProcessPacket runs on the reading thread before the next byte is parsed,
                        // so m_buildPkt is complete and unchanged while it runs.
                        ProcessPacket();
                    }

                    m_protocolState = Protocol.ProtocolState.PRO_EXPECTING_STX;
                    break;
            }
        }
    }
}
