namespace LSA_DeviceCommon
{
    /// <summary>
    /// Device families. A name that also stands in BRIDEVEL_DeviceCommon.eDeviceType has the same number
    /// there, so the two compare equal by value.
    /// </summary>
    public enum eDeviceType
    {
        FC100 = 1,
        FC200 = 3,
        FC250 = 4,
        Handset = 40,
        Relay = 41,
        Camera = 42,
        C5X = 43,
        FC500 = 44,
        HS420 = 45,
        HS425 = 46,
        HS430 = 47,
        TX500 = 48,
        AZ = 49,
        MN = 50,
        SL7500 = 51,
        LSA_XR = 52,
        LSA_Micropump_III = 53
    }

    /// <summary>Firmware revision ids of the firmware repository (FirmwareRevisionID); 0 when not found.</summary>
    public enum eFirmwareRevisionID
    {
        FW_VERSOIN_UNKNOWN = 0,
        eLSA_Firmware_Rev_15 = 15,
        eLSA_Firmware_Rev_16 = 16,
        FC250_24B_Plus = 241,
        FC250_24B_Pro = 242
    }

    /// <summary>Same numbers as PlusDeviceHandler.Device.eEventLogDownloadResult, which callers compare it with.</summary>
    public enum eEventLogDLResult
    {
        Success = 0,
        Failed = 1
    }
}
