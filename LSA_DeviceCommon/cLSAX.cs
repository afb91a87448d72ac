using System.Text.RegularExpressions;
using PlusDomain;

namespace LSA_DeviceCommon
{
    /// <summary>Settings and serial-number rules shared by the device code.</summary>
    public static class cLSAX
    {
        /// <summary>Where downloaded event logs and the link logs (LLF) are written; null while no folder is set.</summary>
        public static string EventLogDirectory { get; private set; }
        public static string LLFDirectory { get; private set; }

        public static void SetEventLogDirectory(string sEventLogDir, string sLLFDir)
        {
            EventLogDirectory = string.IsNullOrEmpty(sEventLogDir) ? null : sEventLogDir;
            LLFDirectory = string.IsNullOrEmpty(sLLFDir) ? null : sLLFDir;
        }

        /// <summary>The firmware unit type of a device part (the firmware repository is keyed by it).</summary>
        public static UnitTypeID GetUnitTypeFromDeviceType(eDeviceType type)
        {
            switch (type)
            {
                case eDeviceType.Relay: return UnitTypeID.RelayFW;
                case eDeviceType.Camera: return UnitTypeID.CameraFW;
                default: return UnitTypeID.HandsetFW;
            }
        }

        /// <summary>A relay serial is two letters and six digits (e.g. FR123456).</summary>
        public static bool IsSerialRelay(string sSerial)
        {
            return sSerial != null && Regex.IsMatch(sSerial.Trim(), "^[A-Za-z]{2}[0-9]{6}$");
        }

        /// <summary>A photo relay is a relay whose serial starts with PR.</summary>
        public static bool IsSerialPhotoRelay(string sSerial)
        {
            return IsSerialRelay(sSerial) && sSerial.Trim().StartsWith("PR", System.StringComparison.OrdinalIgnoreCase);
        }
    }
}
