/*
 * Reads, writes, erases and checks settings on the connected devices over the packet protocol, and
 * adds status helpers that read the cached device info and status fields. A read sends a request
 * command through GetCommandedPacket. On success it builds its result from a shared member field
 * such as m_HsOptions or m_Dates. A write first takes a layout and block length from the device's
 * firmware version; when the version has no known layout it reads the same settings once and
 * reuses the layout and length they report. The options setters confirm through
 * SendAndConfirmPacket, while SetDates and SetFlexField send, then read back and compare. Setters
 * return 1 on success, 0 when a needed preliminary read fails, and negative codes for send or
 * verify failures.
 */
using System;
using System.Data;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.IO.Ports;
using System.Linq;

using FTD2XX_NET;
using static L250_DLL.Protocol;


namespace L250_DLL
{
    public partial class L250
    {
        #region Helper methods
        /// <summary>
        /// Bootloader and application device types share one DeviceInfo, so both report the same
        /// isConnected flag. For example, PRO_HANDSET_BOOTLOADER_DEVICE and
        /// PRO_FC250_HANDSET_DEVICE both read handsetInfo. Any type not listed here yields false,
        /// including PRO_NULL_DEVICE.
        /// </summary>
        public bool DeviceIsConnected(DeviceType device)
        {
            switch (device)
            {
                case DeviceType.PRO_HANDSET_BOOTLOADER_DEVICE:
                case DeviceType.PRO_FC250_HANDSET_DEVICE:
                    return handsetInfo.isConnected;
                case DeviceType.PRO_RELAY_BOOTLOADER_DEVICE:
                case DeviceType.PRO_FC250_RELAY_DEVICE:
                    return relayInfo.isConnected;
                case DeviceType.PRO_FC250_CAMERA_DEVICE:
                case DeviceType.PRO_CAMERA_BOOTLOADER_DEVICE:
                    return cameraInfo.isConnected;
                case DeviceType.PRO_FC250_RTU_DEVICE:
                case DeviceType.PRO_RTU_BOOTLOADER_DEVICE:
                    return rtuInfo.isConnected;
                case DeviceType.PRO_MMU_BASE_DEVICE:
                case DeviceType.PRO_MMU_BOOTLOADER_DEVICE:
                    return pamV3ControllerInfo.isConnected;
                case DeviceType.PRO_PAMV3_SAMPLER_DEVICE:
                case DeviceType.PRO_PAMV3_SAMPLER_BOOTLOADER_DEVICE:
                    return pamV3SamplerInfo.isConnected;
                case DeviceType.PRO_VMSM_DEVICE:
                case DeviceType.PRO_VMSM_BOOTLOADER_DEVICE:
                    return vmsInfo.isConnected;
                case DeviceType.PRO_ISAM_DEVICE:
                case DeviceType.PRO_ISAM_BOOTLOADER_DEVICE:
                    return isamInfo.isConnected;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Relies on the enum values being ordered: a state strictly between e_Idle and e_Complete
        /// counts as running, while e_Idle, e_Complete and anything after e_Complete do not.
        /// Because &amp;&amp; binds tighter than ||, the result is true when either the random test
        /// or the program test is in that open range.
        /// </summary>
        public bool PamV3TestActive()
        {
            if (((m_PamV3ControllerStatus.randomTestState > PamV3ControllerStatus.eRandomTestState.e_Idle) && (m_PamV3ControllerStatus.randomTestState < PamV3ControllerStatus.eRandomTestState.e_Complete))
                || (m_PamV3ControllerStatus.programTestState > PamV3ControllerStatus.eProgramTestState.e_Idle) && (m_PamV3ControllerStatus.programTestState < PamV3ControllerStatus.eProgramTestState.e_Complete))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// With an explicit device, only the RTU, the camera and the PAMv3 controller (MMU base)
        /// are checked, and any other explicit type returns false. With the default
        /// PRO_NULL_DEVICE, the first connected device in the order RTU, camera, controller decides
        /// alone. So a connected RTU without a fix returns false even if a connected camera has
        /// one.
        /// </summary>
        public bool GpsFixValid(DeviceType device = DeviceType.PRO_NULL_DEVICE)
        {
            if (device != DeviceType.PRO_NULL_DEVICE)
            {
                if (device == DeviceType.PRO_FC250_RTU_DEVICE)
                {
                    return m_RtuStatus.gpsData.fix != 0;
                }
                else if (device == DeviceType.PRO_FC250_CAMERA_DEVICE)
                {
                    return m_CameraStatus.gpsData.fix != 0;
                }
                else if (device == DeviceType.PRO_MMU_BASE_DEVICE)
                {
                    return m_PamV3ControllerStatus.gpsData.fix != 0;
                }
            }
            else
            {
                if (rtuInfo.isConnected)
                {
                    return m_RtuStatus.gpsData.fix != 0;
                }
                else if (cameraInfo.isConnected)
                {
                    return m_CameraStatus.gpsData.fix != 0;
                }
                else if (pamV3ControllerInfo.isConnected)
                {
                    return m_PamV3ControllerStatus.gpsData.fix != 0;
                }
            }
            return false;
        }

        /// <summary>
        /// The PAMv3 controller takes precedence: when it is connected, its client state decides
        /// and the camera is never looked at. Both state machines fold into four outcomes. Setup
        /// and waiting steps before data transfer count as CONNECTING, and sending or acknowledging
        /// steps count as CONNECTED. Unlisted states map to NOT_APPLICABLE, as does having neither
        /// device connected.
        /// </summary>
        public WirelessConnectionState GetWirelessConnectionState()
        {
            if (pamV3ControllerInfo.isConnected)
            {
                switch (m_PamV3ControllerStatus.clientState)
                {
                    case PamV3ControllerStatus.eClientState.POWER_OFF:
                    case PamV3ControllerStatus.eClientState.PREPARE_TO_POWER_DOWN:
                        return WirelessConnectionState.OFF;
                    case PamV3ControllerStatus.eClientState.FAILED:
                    case PamV3ControllerStatus.eClientState.FAILED_TO_CONNECT:
                        return WirelessConnectionState.FAILED;
                    // The client state named OFF is reported as CONNECTING, not as
                    // WirelessConnectionState.OFF; only POWER_OFF and PREPARE_TO_POWER_DOWN above
                    // map to OFF.
                    case PamV3ControllerStatus.eClientState.OFF:
                    case PamV3ControllerStatus.eClientState.CELL_INITIALIZE:
                    case PamV3ControllerStatus.eClientState.GET_MEID:
                    case PamV3ControllerStatus.eClientState.NETWORK_REGISTRATION:
                    case PamV3ControllerStatus.eClientState.ENABLE_GPS:
                    case PamV3ControllerStatus.eClientState.GET_SIGNAL_STRENGTH:
                    case PamV3ControllerStatus.eClientState.GET_LOCATION:
                    case PamV3ControllerStatus.eClientState.CONNECT:
                    case PamV3ControllerStatus.eClientState.WAIT_FOR_FIX:
                    case PamV3ControllerStatus.eClientState.WAIT_FOR_CELLULAR:
                        return WirelessConnectionState.CONNECTING;
                    case PamV3ControllerStatus.eClientState.SEND_STATUS:
                    case PamV3ControllerStatus.eClientState.WAIT_FOR_STATUS_ACK:
                    case PamV3ControllerStatus.eClientState.SEND_UNSENT_ITEMS:
                    case PamV3ControllerStatus.eClientState.SEND_EVENT:
                    case PamV3ControllerStatus.eClientState.WAIT_FOR_EVENT_ACK:
                    case PamV3ControllerStatus.eClientState.SEND_IMAGE:
                    case PamV3ControllerStatus.eClientState.SEND_IMAGE_DATA:
                    case PamV3ControllerStatus.eClientState.WAIT_FOR_IMAGE_DATA_ACK:
                    case PamV3ControllerStatus.eClientState.ENTER_COMMAND_MODE_WAIT:
                        return WirelessConnectionState.CONNECTED;
                    default:
                        return WirelessConnectionState.NOT_APPLICABLE;
                }
            }

            if (cameraInfo.isConnected)
            {
                switch (m_CameraStatus.cellState)
                {
                    // For the camera, COMPLETE maps to OFF, not CONNECTED; only the CONNECTED cell
                    // state reports a live link.
                    case CameraStatus.eCellState.COMPLETE:
                        return WirelessConnectionState.OFF;
                    case CameraStatus.eCellState.FAILED:
                        return WirelessConnectionState.FAILED;
                    case CameraStatus.eCellState.POWER_UP:
                    case CameraStatus.eCellState.INIT:
                    case CameraStatus.eCellState.ENABLE_GPS:
                    case CameraStatus.eCellState.WAIT_FOR_GPS:
                    case CameraStatus.eCellState.NETWORK_REG:
                    case CameraStatus.eCellState.CONNECT:
                        return WirelessConnectionState.CONNECTING;
                    case CameraStatus.eCellState.CONNECTED:
                        return WirelessConnectionState.CONNECTED;
                    default:
                        return WirelessConnectionState.NOT_APPLICABLE;
                }
            }

            return WirelessConnectionState.NOT_APPLICABLE;
        }

        /// <summary>
        /// True only when the handset's Bluetooth app init state is SUCCESS; every other state,
        /// including ones still in progress, gives false.
        /// </summary>
        public bool PAMv2OptionsSentToPhone()
        {
            return (m_HandsetStatus.btAppInitState == HandsetStatus.BluetoothInitState.SUCCESS);
        }

        /// <summary>
        /// Accelerometer support and EV cable support are both decided by the same hardware
        /// revision window, so changing RelayIsRevE changes both answers.
        /// </summary>
        public bool RelaySupportsAccelerometer()
        {
            return RelayIsRevE();
        }

        public bool RelaySupportsEvCable()
        {
            return RelayIsRevE();
        }

        /// <summary>
        /// Rev E was between version 1.52-1.88
        /// </summary>
        /// <returns></returns>
        private bool RelayIsRevE()
        {
            // Requests the relay status on every call, passing false and 1800 to GetRelayStatus,
            // and keeps only its hwRevision.
            float hwRev = GetRelayStatus(false, 1800).hwRevision;
            // Both bounds are inclusive: 152 and 188 count. Because the value is a float, 151.9 or
            // 188.5 does not count.
            return (hwRev >= 152 && hwRev <= 188);
        }
        #endregion

        #region Command Requests
        /// <summary>
        /// Returns null both when the handset is not connected and when no options packet comes
        /// back, so callers can tell the two apart only from the log. On success the result is a
        /// new HandsetOptions built from m_HsOptions.
        /// </summary>
        public HandsetOptions GetHandsetOptions()
        {
            DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE;

            if (!handsetInfo.isConnected)
            {
                Log(LogLevel.DEBUG, "Failed to receive handset options, handset not connected");
                return null;
            }

            if (GetCommandedPacket(device, Commands.PRO_CMD_READ_HANDSET_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS) <= 0)
            {
                Log(LogLevel.DEBUG, "Failed to receive handset options");
                return null;
            }

            return new HandsetOptions(m_HsOptions);
        }

        /// <summary>
        /// Returns 0 when no layout is known for the firmware and the fallback read fails, -1 when
        /// the write is not confirmed, and 1 on success. options is passed by ref because its
        /// preamble layout and length, and possibly its grace period service date, are overwritten
        /// here; the caller sees those changes.
        /// </summary>
        public int SetHandsetOptions(ref HandsetOptions options)
        {
            DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE;
            GenericPkt pkt = new GenericPkt();
            byte layout = 0;
            ushort length = 0;

            // VersionToLayoutLength leaves layout at 0 when the handset firmware version has no
            // known layout. The handset is then read, and the layout and length it reports are
            // reused for the write.
            VersionToLayoutLength(PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS, GetDeviceVersion(device), ref layout, ref length);
            if (layout == 0)
            {
                // The new instance is replaced at once by the read result; only that result's
                // preamble is used.
                HandsetOptions cmd = new HandsetOptions();

                cmd = GetHandsetOptions();
                if (cmd == null)
                {
                    return 0;
                }
                layout = cmd.preamble.layout;
                length = cmd.preamble.length;
            }

            // An all-zero DateTime250, built only to compare against the caller's grace period
            // service date.
            DateTime250 zeroDate = new DateTime250();
            zeroDate.Zeroize();

            // Applies only to handset firmware 1115 or older. An all-zero grace period date is
            // given second = 1 before sending; newer firmware and non-zero dates are sent as
            // given.
            if ((handsetInfo.firmwareVersion <= 1115) && (options.gracePeriodServiceDate.isEqual(zeroDate)))
            {
                options.gracePeriodServiceDate.second = 1; //service date must be an invalid date for scope to not expire. With older versions of firmware only second is checked. If later versions are used, all of the date options will be checked.
            }

            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS;
            pkt.pktPreamble.blockLength = length;

            // The block's own preamble gets the same layout and length as the packet's blockLength
            // before ToByteArray serializes it.
            options.preamble.layout = layout;
            options.preamble.length = length;
            pkt.block = options.ToByteArray();

            // SendAndConfirmPacket is given the options read command and the options packet type
            // along with the packet; any result above 0 counts as success.
            if (SendAndConfirmPacket(device, ref pkt, Commands.PRO_CMD_READ_HANDSET_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_HANDSET_OPTIONS) > 0)
            {
                return LogReturn(1, options.ToString());
            }
            return LogReturn(-1, "Failed to Set handset options");
        }

        /// <summary>
        /// Passes SendCommand's result straight through. The false argument matches the other zap
        /// methods here.
        /// </summary>
        public int ZapHandsetOptions()
        {
            return SendCommand(DeviceType.PRO_FC250_HANDSET_DEVICE, Commands.PRO_CMD_ZAP_HANDSET_OPTIONS_PKT, false);
        }

        /// <summary>
        /// Only the handset, camera and RTU are accepted, and the chosen DeviceInfo is used only
        /// for the connection check. An unsupported type, a disconnected device and a failed read
        /// all return null, each with its own log line.
        /// </summary>
        public CameraOptions GetCameraOptions(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            DeviceInfo deviceinfo;
            #region select the device desired and verify connection
            switch (device)
            {

                case DeviceType.PRO_FC250_HANDSET_DEVICE:
                    deviceinfo = handsetInfo;
                    break;
                case DeviceType.PRO_FC250_CAMERA_DEVICE:
                    deviceinfo = cameraInfo;
                    break;
                case DeviceType.PRO_FC250_RTU_DEVICE:
                    deviceinfo = rtuInfo;
                    break;
                default:
                    Log(LogLevel.DEBUG, "Failed to receive camera options from " + device.ToString() + ". Device not supported");
                    return null;
            }
            if (!deviceinfo.isConnected)
            {
                Log(LogLevel.DEBUG, "Failed to receive camera options from " + device.ToString() + ". Device not connected");
                return null;
            }
            #endregion
            if (GetCommandedPacket(device, Commands.PRO_CAM_CMD_READ_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS) <= 0)
            {
                Log(LogLevel.DEBUG, "Failed to receive camera options from " + device.ToString());
                return null;
            }

            return new CameraOptions(m_CamOptions);
        }

        /// <summary>
        /// Same sequence as SetHandsetOptions, without the grace period date change. The fallback
        /// read goes through GetCameraOptions, so when no layout is known only the handset, camera
        /// and RTU can be written; the other cases return 0.
        /// </summary>
        public int SetCameraOptions(ref CameraOptions options, DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            GenericPkt pkt = new GenericPkt();
            byte layout = 0;
            ushort length = 0;

            VersionToLayoutLength(PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS, GetDeviceVersion(device), ref layout, ref length);
            if (layout == 0)
            {
                CameraOptions cmd = new CameraOptions();

                cmd = GetCameraOptions(device);
                if (cmd == null)
                {
                    return 0;
                }
                layout = cmd.preamble.layout;
                length = cmd.preamble.length;

            }

            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS;
            pkt.pktPreamble.blockLength = length;

            options.preamble.layout = layout;
            options.preamble.length = length;
            pkt.block = options.ToByteArray();

            if (SendAndConfirmPacket(device, ref pkt, Commands.PRO_CAM_CMD_READ_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS) > 0)
            {
                return LogReturn(1, options.ToString());
            }
            return LogReturn(-1, "Failed to set camera options in " + device.ToString());
        }

        public int ZapCameraOptions(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            return SendCommand(device, Commands.PRO_CAM_CMD_ZAP_OPTIONS, false);
        }

        /// <summary>
        /// The connection check passes if either the controller or the sampler is connected,
        /// whichever device was asked for; the request itself still goes to device.
        /// </summary>
        public PamV3Options GetPAMV3Options(DeviceType device = DeviceType.PRO_MMU_BASE_DEVICE)
        {
            if (!pamV3ControllerInfo.isConnected && !pamV3SamplerInfo.isConnected)
            {
                Log(LogLevel.DEBUG, "No device connected to request PAMv3 options from! Device Req: " + device.ToString());
                return null;
            }

            if (GetCommandedPacket(device, Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_MMU_OPTIONS) <= 0)
            {
                Log(LogLevel.DEBUG, "Failed to receive PAMv3 options from " + device.ToString());
                return null;
            }

            return new PamV3Options(m_PamV3Options);
        }

        /// <summary>
        /// Only the handset gets a firmware check: versions below 1070 or above 11181 return null
        /// without sending anything, so 1069 is refused and 1070 through 11181 are accepted. Other
        /// devices skip both this check and any connection check. The read uses the same command
        /// and MMU options packet type as the PAMv3 read, but builds the result from
        /// m_PamV2Options.
        /// </summary>
        public MmuOptions GetPAMV2Options(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            if (device == DeviceType.PRO_FC250_HANDSET_DEVICE)
            {
                if ((handsetInfo.firmwareVersion < 1070) || (handsetInfo.firmwareVersion > 11181))
                {
                    Log(LogLevel.DEBUG, "Handset version does not support PAMv2");
                    return null;
                }
            }

            if (GetCommandedPacket(device, Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_MMU_OPTIONS) <= 0)
            {
                Log(LogLevel.DEBUG, "Failed to receive PAMv2 options from " + device.ToString());
                return null;
            }

            return new MmuOptions(m_PamV2Options);
        }

        /// <summary>
        /// Sets the PAMv3 options of both the controller and sampler. SendAndConfirmPacket has some built in redundancy.
        /// </summary>
        /// <param name="options"></param>
        /// <param name="device"></param>
        /// <returns></returns>
        public int SetPAMV3Options(ref PamV3Options options, DeviceType device = DeviceType.PRO_MMU_BASE_DEVICE)
        {
            GenericPkt pkt = new GenericPkt();
            byte layout = 0;
            ushort length = 0;

            VersionToLayoutLength(PacketType.PRO_PKT_TYPE_MMU_OPTIONS, GetDeviceVersion(device), ref layout, ref length);
            if (layout == 0)
            {
                PamV3Options cmd = new PamV3Options();

                cmd = GetPAMV3Options(device);
                if (cmd == null)
                {
                    return 0;
                }
                layout = cmd.preamble.layout;
                length = cmd.preamble.length;
            }

            DateTime250 zeroDate = new DateTime250();
            zeroDate.Zeroize();

            // The zero-date adjustment is keyed on the sampler's firmware version (1000 or older),
            // whatever device was passed.
            if ((pamV3SamplerInfo.firmwareVersion <= 1000) && (options.gracePeriodServiceDate.isEqual(zeroDate)))
            {
                options.gracePeriodServiceDate.second = 1; //service date must be an invalid date for scope to not expire. With older versions of firmware only second is checked. If later versions are used, all of the date options will be checked.
            }

            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_MMU_OPTIONS;
            pkt.pktPreamble.blockLength = length;

            options.preamble.layout = layout;
            options.preamble.length = length;
            pkt.block = options.ToByteArray();

            // The write goes first to device and, only if that succeeds, to the sampler. A failure
            // at either step returns -1 and names the device that failed. Nothing here undoes the
            // first write when the sampler step fails.
            if (SendAndConfirmPacket(device, ref pkt, Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_MMU_OPTIONS) <= 0)
            {
                return LogReturn(-1, "Failed to set PAMv3 options in " + device.ToString());
            }
            // Only the device argument passed to SendAndConfirmPacket changes. pkt is reused as
            // is, including the destDevice and destSerial set above.
            device = DeviceType.PRO_PAMV3_SAMPLER_DEVICE;

            if (SendAndConfirmPacket(device, ref pkt, Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_MMU_OPTIONS) <= 0)
            {
                return LogReturn(-1, "Failed to set PAMv3 options in " + device.ToString());
            }

            return LogReturn(1, options.ToString());
        }

        /// <summary>
        /// Refuses an unsupported handset version with -2 before any other step, and a failed
        /// fallback read returns 0 with a log line. The version window matches GetPAMV2Options, so
        /// a handset that passes here is not refused again by the fallback read.
        /// </summary>
        public int SetPAMV2Options(ref MmuOptions options, DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            GenericPkt pkt = new GenericPkt();
            byte layout = 0;
            ushort length = 0;

            if (device == DeviceType.PRO_FC250_HANDSET_DEVICE)
            {
                if ((handsetInfo.firmwareVersion < 1070) || (handsetInfo.firmwareVersion > 11181))
                {
                    return LogReturn(-2, "Handset version does not support PAMv2");
                }
            }

            VersionToLayoutLength(PacketType.PRO_PKT_TYPE_MMU_OPTIONS, GetDeviceVersion(device), ref layout, ref length);
            if (layout == 0)
            {
                MmuOptions cmd = new MmuOptions();

                cmd = GetPAMV2Options(device);
                if (cmd == null)
                {
                    return LogReturn(0, "Failed to set MMU options in " + device.ToString() + ". Did not recieve initial options from device.");
                }
                    
                layout = cmd.preamble.layout;
                length = cmd.preamble.length;
            }

            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_MMU_OPTIONS;
            pkt.pktPreamble.blockLength = length;

            options.preamble.layout = layout;
            options.preamble.length = length;
            pkt.block = options.ToByteArray();

            if (SendAndConfirmPacket(device, ref pkt, Commands.PRO_HMB_CMD_READ_DEVICE_OPTIONS_PKT, PacketType.PRO_PKT_TYPE_MMU_OPTIONS) > 0)
            {
                return LogReturn(1, options.ToString());
            }
            return LogReturn(-1, "Failed to set MMU options in " + device.ToString());
        }

        /// <summary>
        /// Sends the same command value as ZapCameraOptions to the given device.
        /// </summary>
        public int ZapMmuOptions(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            return SendCommand(device, Commands.PRO_CAM_CMD_ZAP_OPTIONS, false);
        }
        
        /// <summary>
        /// ISA devices are asked with the generic request command and 75 as ISApacketNum; other
        /// devices get the flex field read command. Either way, the first reply must arrive before
        /// the loop, or null is returned.
        /// </summary>
        public string GetFlexField(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            if (IsIsaDevice(device))
            {
                byte ISApacketNum = 75;
                if (GetCommandedPacket(device, Commands.PRO_VMS_CMD_REQ_PKT, PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD, ISApacketNum) <= 0)
                    return null;
            }
            else
            {
                if (GetCommandedPacket(device, Commands.PRO_CMD_READ_SOFTWARE_FLEX_FIELD, PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD) <= 0)
                    return null;
            }

            // The text can span several packets. Each pass waits up to 500 ms for one more flex
            // packet and stops once m_FlexField marks the last one. Any gap longer than that
            // returns null, and the loop ends only because received flex packets update
            // m_FlexField.
            while (m_FlexField.lastPacket == 0)
            {
                if (!(WaitForRxPacket(PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD, device, 500)))
                {
                    Log(LogLevel.DEBUG, "Failed to receive entire flex field");
                    return null;
                }
            }

            return m_FlexField.GetFullString();
        }

        /// <summary>
        /// Returns 1 when the text is written and read back identical; -1 if the first block is not
        /// transmitted; -2 or -3 if an acknowledgement for the first or a later block is missing;
        /// -4 if the text is too long; and -5 if the read-back fails or differs. flexString is
        /// passed by ref but only read.
        /// </summary>
        public int SetFlexField(ref string flexString, DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            GenericPkt pkt = new GenericPkt();
            FlexField flexField = new FlexField();
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD;
            // Every packet carries the full fixed block length even when the last chunk is
            // shorter; the unused bytes are cleared to zero below.
            pkt.pktPreamble.blockLength = flexField.BlockLength();

            // The limits count UTF-8 bytes, not characters. A string of 2000 two-byte characters
            // is 4000 bytes: it just fits the general limit but exceeds the ISA limit of 1000.
            byte[] flexArray = Encoding.UTF8.GetBytes(flexString);
            int byteCount = flexArray.Length;
            int byteMax = 4000;

            if (IsIsaDevice(device)) //ISAm has a smaller limitation
            {
                byteMax = 1000;
            }
            if (byteCount > byteMax)
            {
                return LogReturn(-4, string.Format("Failed to set Flex Field: Byte count {0} is greater than {1}", byteCount, byteMax));
            }

            // The text is split into chunks the size of the FlexField buffer. With a 100-byte
            // buffer, for example, 250 bytes become blocks 0, 1 and 2 holding 100, 100 and 50
            // bytes, and only block 2 has lastPacket 1 and expectMorePackets 0. An empty string
            // sends no blocks, yet the closing command and read-back below still run.
            int max = flexField.flexField.Length;
            byte currentBlock = 0;
            for (int offset = 0; offset < byteCount; offset += max)
            {
                int length = Math.Min(max, byteCount - offset);
                if (offset + length < byteCount)
                {
                    flexField.lastPacket = 0;
                    pkt.pktPreamble.expectMorePackets = 1;
                }
                else
                {
                    flexField.lastPacket = 1;
                    pkt.pktPreamble.expectMorePackets = 0;
                }
                flexField.blockNum = currentBlock++;
                // Clearing first keeps bytes of the previous, longer chunk out of a shorter final
                // chunk.
                Array.Clear(flexField.flexField, 0, flexField.flexField.Length);
                Array.Copy(flexArray, offset, flexField.flexField, 0, length);
                pkt.block = flexField.ToByteArray();

                // Only the first block is sent with the false flag and must be confirmed by
                // WaitForTxPacket within 2000 ms; later blocks use the true flag with no transmit
                // wait. Each block then waits up to 900 ms for a command packet from the device as
                // its acknowledgement, except when the target is the VMSM.
                if (flexField.blockNum == 0)
                {
                    SendPacket(ref pkt, false);
                    if (!WaitForTxPacket(2000))
                    {
                        return LogReturn(-1, String.Format("Failed to transmit flex packet to {0}", device));
                    }
                    if (device != DeviceType.PRO_VMSM_DEVICE) //protocol changed to be send and forget for easier set by vms utility
                    {
                        if (!WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, device, 900))
                        {
                            return LogReturn(-2, String.Format("Failed to receive ack sending flex packet to {0}", device));
                        }
                    }
                }
                else
                {
                    SendPacket(ref pkt, true);
                    if (device != DeviceType.PRO_VMSM_DEVICE) //protocol changed to be send and forget for easier set by vms utility
                    {
                        if (!WaitForRxPacket(PacketType.PRO_PKT_TYPE_COMMAND, device, 900))
                        {
                            return LogReturn(-3, String.Format("Failed to receive ack sending flex packet to {0}", device));
                        }
                    }
                }
            }
            // After the last block, the handset gets its own acknowledge-last-packet command and
            // every other device gets the camera one. The results of these calls are ignored.
            if ((device == DeviceType.PRO_FC250_HANDSET_DEVICE))
            {
                SendCommand(device, Commands.PRO_CMD_HS_ACK_LAST_PACKET, true, 0, 0, 0, false, true);
            }
            else
            {
                SendCommand(device, Commands.PRO_CAM_CMD_ACK_LAST_PACKET, true, 0, 0, 0, false, true);
            }

            if (device == DeviceType.PRO_VMSM_DEVICE)
            {
                Thread.Sleep(2000); //Takes time for the VMS to save the flex field to eeprom
            }

            // The write is verified by reading the whole flex field back and comparing it with the
            // original string using ordinal equality; a null read-back also counts as not
            // verified.
            string str = GetFlexField(device);
            if ((str == null) || (!str.Equals(flexString)))
            {
                return LogReturn(-5, String.Format("Flex field set and NOT verified to {0}: {1}{2}{3}", pkt.pktPreamble.destDevice, pkt.pktPreamble.destSerial,
                                            Environment.NewLine, flexString));
            }

            return LogReturn(1, String.Format("{0} set and verified to {1}: {2}{3}{4}", pkt.pktPreamble.pktType, pkt.pktPreamble.destDevice,
                                               pkt.pktPreamble.destSerial, Environment.NewLine, flexString));
        }

        public int ZapFlexField(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            return SendCommand(device, Commands.PRO_CMD_ZAP_SOFTWARE_FLEX_FIELD, false);
        }
        
        /// <summary>
        /// Gets the dates from one of the specified devices. If no device is specified, the Handset will be queried.
        /// </summary>
        /// <param name="device"></param>
        /// <returns></returns>
        public Dates GetDates(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            // The handset and the PAMv3 sampler share the handset read command, the camera and the
            // MMU base share the HMB read, and the relay has its own. Any other device returns
            // null without sending anything. A successful result is a new Dates built from
            // m_Dates, logged in full at DETAILED level.
            Commands cmd = Commands.PRO_CMD_NOP;

            if ((device == DeviceType.PRO_FC250_HANDSET_DEVICE) || (device == DeviceType.PRO_PAMV3_SAMPLER_DEVICE))
            {
                cmd = Commands.PRO_CMD_READ_DATES_PKT;
            }
            else if (device == DeviceType.PRO_FC250_RELAY_DEVICE)
            {
                cmd = Commands.PRO_REL_CMD_READ_DATES_PKT;
            }
            else if ((device == DeviceType.PRO_FC250_CAMERA_DEVICE) || (device == DeviceType.PRO_MMU_BASE_DEVICE))
            {
                cmd = Commands.PRO_HMB_CMD_READ_DATES_PKT;
            }
            else
            {
                Log(LogLevel.DEBUG, "GetDates unsupported device");
                return null;
            }
            if (GetCommandedPacket(device, cmd, PacketType.PRO_PKT_TYPE_DATES) > 0)
            {
                Log(LogLevel.DETAILED, "Recieved : " + Environment.NewLine + m_Dates.ToString());
                return new Dates(m_Dates);
            }
            Log(LogLevel.DEBUG, "GetDates failed to read");
            return null;
        }

        /// <summary>
        /// Unlike the options setters, this sends with SendPacket, waits only for transmission (up
        /// to 2000 ms), then checks the write with a fresh GetDates. Returns 0 if a needed layout
        /// read fails, -1 on a transmit timeout, -2 if the read-back fails, -3 if no time shift
        /// gives a match, and 1 when verified. With a known layout, an unsupported device is still
        /// sent the packet and then fails at -2.
        /// </summary>
        public int SetDates(ref Dates dates, DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            GenericPkt pkt = new GenericPkt();
            byte layout = 0;
            ushort length = 0;
           
            VersionToLayoutLength(PacketType.PRO_PKT_TYPE_DATES, GetDeviceVersion(device), ref layout, ref length);
            if (layout == 0)
            {
                Dates cmd = new Dates();

                cmd = GetDates(device);
                if (cmd == null)
                {
                    return 0;
                }
                layout = cmd.preamble.layout;
                length = cmd.preamble.length;
            }

            pkt.pktPreamble.pktType = PacketType.PRO_PKT_TYPE_DATES;
            pkt.pktPreamble.destDevice = device;
            pkt.pktPreamble.destSerial = GetDeviceSerial(device);
            pkt.pktPreamble.blockLength = length;

            dates.preamble.layout = layout;
            dates.preamble.length = length;
            pkt.block = dates.ToByteArray();

            SendPacket(ref pkt, false);
            Log(LogLevel.DETAILED, "Sent: " + Environment.NewLine + dates.ToString());

            if(!WaitForTxPacket(2000))
            {
                return LogReturn(-1, "SetDates failed to send packet to " + device.ToString());
            }
            
            Dates checkDate = GetDates(device);
            if (checkDate == null)
            {
                return LogReturn(-2, "SetDates failed to get packet from " + device.ToString());
            }
            
            // Allow a few seconds variation in time to accomodate the delays through USB bridge.
            System.DateTime dt = dates.currentDate.ToSystemDateTime();
            // The read-back clock has moved on since the write, so the check shifts the sent
            // current date by 0 to 5 seconds and compares each time with the read-back. For
            // example, if 10:00:03 was sent, the sent date is tried as 10:00:03,
            // 10:00:04 and so on up to 10:00:08. The first match counts as verified. This
            // overwrites dates.currentDate, so the caller's Dates no longer holds the time it
            // passed in.
            for (int i = 0; i <= 5; i++)
            {
                dates.currentDate = dates.currentDate.FromSystemDateTime(dt.AddSeconds((double)(i)));
                if (checkDate.Equals(ref dates) == true)
                {
                    return LogReturn(1, dates.ToString());
                }
            }
            
            return LogReturn(-3, "SetDates failed to verify write to " + device.ToString());
        }
        
        /// <summary>
        /// Only the handset, the sampler and the relay have a zap command here. The camera and MMU
        /// base, which GetDates can read, return 0 without sending, as does any other device.
        /// </summary>
        public int ZapDates(DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            Commands cmd;

            if ((device == DeviceType.PRO_FC250_HANDSET_DEVICE) || (device == DeviceType.PRO_PAMV3_SAMPLER_DEVICE))
            {
                cmd = Commands.PRO_CMD_ZAP_DATES_PKT;
            }
            else if (device == DeviceType.PRO_FC250_RELAY_DEVICE)
            {
                cmd = Commands.PRO_REL_CMD_ZAP_DATES_PKT;
            }
            else
            {
                return 0;
            }
            return SendCommand(device, cmd, false);
        }
        
        /// <summary>
        /// Read-modify-write: the current dates are read, only serviceDate is replaced, and the
        /// rest is written back as read. A failed read returns 0 with nothing sent, and
        /// transferDates is set only for the handset.
        /// </summary>
        public int SetServiceDate(System.DateTime serviceDate, DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            Dates dates = GetDates(device);
            if (dates == null)
            {
                return 0;
            }
            dates.serviceDate = dates.serviceDate.FromSystemDateTime(serviceDate);
            if (device == DeviceType.PRO_FC250_HANDSET_DEVICE)
            {
                dates.transferDates = true;
            }
            return SetDates(ref dates, device);
        }
        
        /// <summary>
        /// Same read-modify-write as SetServiceDate, but currentDate is replaced. SetDates then
        /// accepts a read-back clock up to five seconds later than currentTime when it verifies.
        /// </summary>
        public int SetCurrentTime(System.DateTime currentTime, DeviceType device = DeviceType.PRO_FC250_HANDSET_DEVICE)
        {
            Dates dates = GetDates(device);
            if (dates == null)
            {
                return 0;
            }
            dates.currentDate = dates.currentDate.FromSystemDateTime(currentTime);
            if (device == DeviceType.PRO_FC250_HANDSET_DEVICE)
            {
                dates.transferDates = true;
            }
            return SetDates(ref dates, device);
        }

        /// <summary>
        /// A connected PAMv3 sampler takes priority over the handset. Otherwise the handset is
        /// chosen without checking that it is connected, and a failed read returns null with a log
        /// line.
        /// </summary>
        public Engineering GetHandsetEngineering()
        {
            DeviceType device;
            if (pamV3SamplerInfo.isConnected)
            {
                device = DeviceType.PRO_PAMV3_SAMPLER_DEVICE;
            }
            else
            {
                device = DeviceType.PRO_FC250_HANDSET_DEVICE;
            }

            if (GetCommandedPacket(device, Commands.PRO_CMD_READ_HANDSET_ENGINEERING_PKT, PacketType.PRO_PKT_TYPE_HANDSET_ENGINEERING) > 0)
            {
                return new Engineering(m_Engineering);
            }

            Log(LogLevel.DEBUG, "Failed to receive engineering data");
            return null;
        }
        #endregion
    }
}
