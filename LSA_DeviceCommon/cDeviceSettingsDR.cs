using System;

namespace LSA_DeviceCommon
{
    /// <summary>
    /// The device option set of a unit (levels, times, recall and violation rules) as the option forms and option
    /// files hold it; cDeviceOptionDR.Settings. Its members are those of PlusDomain.OptionSettingDO (the option
    /// forms cast Settings to it); times are in the units of the option file.
    /// </summary>
    [Serializable]
    public class cDeviceSettingsDR : PlusDomain.OptionSettingDO
    {
    }
}
