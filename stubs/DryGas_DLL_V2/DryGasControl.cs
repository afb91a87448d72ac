// Stand-in for the dry gas cylinder controller library (DryGas_DLL_V2.DryGasControl): there is no controller
// here, so the gas level it reports is the setting DryGasLevel (appSettings key or environment variable
// DRYGAS_LEVEL), the name of a DryGasLevel member; GasOk when unset.
using System;
using System.Configuration;

namespace DryGas_DLL_V2
{
    public class DryGasControl
    {
        /// <summary>Levels the callers test for; controllers of each generation report their own names.</summary>
        public enum DryGasLevel
        {
            GasOk,
            GasLevelOk,
            GasLow,
            DryGasLevelLow_ClosedLoop,
            APPROACHING_EMPTY,
            ALERT_OK,
            NOTHING_NORMAL,
            LegacyController,
            UnknownLegacy
        }

        public DryGasLevel GasLevelOk()
        {
            string setting = Environment.GetEnvironmentVariable("DRYGAS_LEVEL");
            if (string.IsNullOrEmpty(setting))
                setting = ConfigurationManager.AppSettings["DryGasLevel"];
            DryGasLevel level;
            return Enum.TryParse(setting, true, out level) ? level : DryGasLevel.GasOk;
        }
    }
}
