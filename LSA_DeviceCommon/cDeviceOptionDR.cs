using System;

namespace LSA_DeviceCommon
{
    /// <summary>A unit's device options: engine-run detection and the option set.</summary>
    [Serializable]
    public class cDeviceOptionDR
    {
        /// <summary>Engine run method (the device's run method number).</summary>
        public int EngineRun { get; set; }
        public decimal RunLevel { get; set; }
        public decimal RunRise { get; set; }
        /// <summary>Highest engine-run voltage level (older unit family).</summary>
        public decimal MaxRunLevel { get; set; }
        public int MinTachFreq { get; set; }
        public int OverrideSeed { get; set; }
        public cDeviceSettingsDR Settings { get; set; } = new cDeviceSettingsDR();
    }

    /// <summary>Serial and firmware of a unit part (camera) kept across a firmware update.</summary>
    [Serializable]
    public class cDeviceInfoDR
    {
        public string SerialNumber { get; set; }
        public string FirmwareVersion { get; set; }
    }
}
