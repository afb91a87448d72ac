/*
 * Declares the enums and delegate types that the L250 partial class uses for device return codes,
 * logging, test and LED settings, wireless state and event source masks. It also sets the callback
 * signatures for the progress and result events of log downloads, wave file uploads, firmware and
 * boot updates, raw data traffic and calibration. Progress delegates take
 * ProgressChangedEventArgs, while result delegates take L250 argument types.
 */
using System;
using System.IO.Ports;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.ComponentModel;
using System.Resources;

using FTD2XX_NET;
using PlusCommon;

namespace L250_DLL
{
    public partial class L250
    {
        #region -- Constants --
        /// <summary>
        /// Only OK is positive, and FAIL and NO_RESPONSE are negative, so a sign test separates
        /// success from those two failures, with UNSUPPORTED_DEVICE at zero between them.
        /// </summary>
        public enum ReturnCode
        {
            FAIL = -2,
            NO_RESPONSE = -1,
            UNSUPPORTED_DEVICE = 0,
            OK = 1
        }

        /// <summary>
        /// OFF through VERBOSE number 0 to 4 in ascending order, and FORCE is set to 10, above
        /// every other level.
        /// </summary>
        public enum LogLevel
        {
            OFF = 0,
            DEBUG,
            DETAILED,
            DETAILED_W_DOWNLOADS,
            VERBOSE,
            FORCE = 10,
        }

        /// <summary>
        /// Values are explicit on a ushort base, and 1 has no name, so casting 1 gives an unnamed
        /// TestType.
        /// </summary>
        public enum TestType : ushort
        {
            CALIBRATION = 0,
            STABILITY = 2,
            CONFIRMATION = 3,
            SIMULATOR = 4,
            HUMAN = 5
        }

        public enum IrLedLevel : ushort
        {
            OFF = 0,
            LOW = 1,
            MEDIUM = 2,
            HIGH = 3
        }

        /// <summary>
        /// DRY_GAS takes the value 1 implicitly.
        /// </summary>
        public enum AlcoholType:ushort{
            WET_BATH = 0,
            DRY_GAS
        }

        public enum CameraLedType : ushort{
            GREEN = 0,
            IR = 1,
            RED = 2,
            BLUE = 3,
            RTU_GREEN_1 = 4,
            RTU_GREEN_2 = 5,
            RTU_YELLOW_1 = 6,
            RTU_YELLOW_2 = 7
        }

        public enum WirelessConnectionState
        {
            OFF = 0,
            CONNECTING = 1,
            CONNECTED = 2,
            FAILED = 3,
            NOT_APPLICABLE = 4,
            /// <summary>Connected and sending stored data.</summary>
            UPLOADING = 5
        }


        /// <summary>
        /// Each value uses only bits 14 and 15 of a 16-bit word. These are not independent flags:
        /// HOST (0xC000) equals RELAY | CAMERA, so HasFlag(RELAY) is true for HOST, and comparing
        /// for equality after masking with 0xC000 tells the four apart.
        /// </summary>
        public enum EventDeviceMask
        {
            HANDSET         = 0x0000,
            RELAY           = 0x4000,
            CAMERA          = 0x8000,
            HOST            = 0xC000,
        }
        #endregion

        #region -- External events --

        public delegate void LogDownloadProgressUpdate(object sender, ProgressChangedEventArgs e);
        public delegate void LogDownloadResultHandler(object sender, L250.LogDownloadArgs e);
        /// <summary>
        /// FAIL is the first member and so equals zero, which makes it the default value of an
        /// unset result.
        /// </summary>
        public enum LogDownloadResults
        {
            FAIL,
            SUCCESS,
            PARTIAL,
            CANCEL,
        }

        public delegate void ClientImageReadyHandler(object sender, EventArgs e);

        
        public delegate void WaveFileUploadProgressUpdate(object sender, ProgressChangedEventArgs e);
        public delegate void WaveFileUploadResultHandler(object sender, L250.WaveFileUploadArgs e);
        /// <summary>
        /// FAIL is zero and is the default.
        /// </summary>
        public enum WaveFileUploadResults
        {
            FAIL,
            SUCCESS
        }
        public delegate void FwUpdateProgressUpdate(object sender, ProgressChangedEventArgs e);
        public delegate void FwUploadResultHandler(object sender, L250.FwUploadArgs e);
        public enum FwUploadResults
        {
            FAIL,
            SUCCESS
        }

        /// <summary>
        /// The remote result handler reuses FwUploadArgs, the same argument type as local firmware
        /// uploads.
        /// </summary>
        public delegate void RemoteFwUploadProgressUpdate(object sender, ProgressChangedEventArgs e);
        public delegate void RemoteFwUploadResultHandler(object sender, L250.FwUploadArgs e);
        public delegate void BootUpdateProgressUpdate(object sender, ProgressChangedEventArgs e);
        public delegate void BootUploadResultHandler(object sender, L250.BootUploadArgs e);
        public enum BootUploadResults
        {
            FAIL,
            SUCCESS
        }

        public delegate void RawDataReceivedHandler(object sender, byte[] data, int length, bool rx);

        public delegate void CalBlowCompleteHandler(object sender, L250.CalBlowCompleteArgs e);

        public delegate void CalBlowGasHandler(object sender, L250.CalBlowDryGasArgs e);

        public delegate void CalTimeUntilTestHandler(object sender, L250.CalTimeUntilTestArgs e);

        public delegate void CalibrationCompleteHandler(object sender, L250.CalibrationCompleteArgs e);
        /// <summary>
        /// FAIL is zero, so an unset result reads as FAIL rather than CANCELLED.
        /// </summary>
        public enum CalibrationResults
        {
            FAIL,
            SUCCESS,
            CANCELLED
        }

        public delegate void WriteLLFHandler(Object sender, L250.WriteLLFArgs e);

        #endregion
    }
}
