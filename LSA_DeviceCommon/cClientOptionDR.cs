using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace LSA_DeviceCommon
{
    /// <summary>A client's interlock options: hum, horn, retests, override/bypass, immobilisation, restricted driving, warmups and test times.</summary>
    [Serializable]
    public class cClientOptionDR
    {
        public long ClientID { get; set; }
        public short Hum { get; set; }
        public bool Horn { get; set; }
        public bool RunningRetest { get; set; }
        public bool StandingRetest { get; set; }
        public int EmergencyOverride { get; set; }
        public int EmergencyBypass { get; set; }
        public int OverrideLength { get; set; }
        public int OverrideGrace { get; set; }
        public int LockoutStarts { get; set; }
        public bool ImmobileEnable { get; set; }
        public DateTime ImmobileDT { get; set; }
        public short FlowAmount { get; set; }
        public bool RestrictEnable { get; set; }
        public bool RestrictSundayA { get; set; }
        public bool RestrictMondayA { get; set; }
        public bool RestrictTuesdayA { get; set; }
        public bool RestrictWednesdayA { get; set; }
        public bool RestrictThursdayA { get; set; }
        public bool RestrictFridayA { get; set; }
        public bool RestrictSaturdayA { get; set; }
        public bool RestrictSundayB { get; set; }
        public bool RestrictMondayB { get; set; }
        public bool RestrictTuesdayB { get; set; }
        public bool RestrictWednesdayB { get; set; }
        public bool RestrictThursdayB { get; set; }
        public bool RestrictFridayB { get; set; }
        public bool RestrictSaturdayB { get; set; }
        public DateTime RestrictStartTimeA1 { get; set; }
        public DateTime RestrictEndTimeA1 { get; set; }
        public DateTime RestrictStartTimeA2 { get; set; }
        public DateTime RestrictEndTimeA2 { get; set; }
        public DateTime RestrictStartTimeA3 { get; set; }
        public DateTime RestrictEndTimeA3 { get; set; }
        public DateTime RestrictStartTimeB1 { get; set; }
        public DateTime RestrictEndTimeB1 { get; set; }
        public DateTime RestrictStartTimeB2 { get; set; }
        public DateTime RestrictEndTimeB2 { get; set; }
        public DateTime RestrictStartTimeB3 { get; set; }
        public DateTime RestrictEndTimeB3 { get; set; }
        /// <summary>Minutes of driving allowed in a restricted period; -1 for none.</summary>
        public int RestrictAllowDriveTime { get; set; }
        public bool WarmEnable1 { get; set; }
        public bool WarmEnable2 { get; set; }
        public bool WarmEnable3 { get; set; }
        public DateTime WarmTime1 { get; set; }
        public DateTime WarmTime2 { get; set; }
        public DateTime WarmTime3 { get; set; }
        public List<cProgramTestTime> ProgramTestTimes { get; set; } = new List<cProgramTestTime>();
        /// <summary>Random test windows; the option forms put PlusDomain.RandomTestTimeDO items in it.</summary>
        public List<PlusDomain.RandomTestTimeDO> RandomTestTimes { get; set; } = new List<PlusDomain.RandomTestTimeDO>();
        /// <summary>Show the BrAC reading on the handset after a pass, a warn or a fail (older unit family).</summary>
        public bool DisplayPassBrac { get; set; }
        public bool DisplayWarnBrac { get; set; }
        public bool DisplayFailBrac { get; set; }
        /// <summary>Jurisdiction the options were saved for (stamped before a manifest write).</summary>
        public PlusDomain.JurisdictionID JurisdictionID { get; set; }

        /// <summary>Every option to its empty value: false, 0, DateTime.MinValue, no test time lists.</summary>
        public void SetToNull()
        {
            foreach (var p in GetType().GetProperties())
                if (p.CanWrite)
                    p.SetValue(this, p.PropertyType.IsValueType ? Activator.CreateInstance(p.PropertyType) : null);
        }
    }

    public static class cClientOptionDRExtensions
    {
        /// <summary>True when every option equals the other's; a client with no options on file (Nothing) equals only another with none.</summary>
        public static bool EqualsPrivate(this cClientOptionDR oOption, cClientOptionDR other)
        {
            return JsonConvert.SerializeObject(oOption) == JsonConvert.SerializeObject(other);
        }
    }
}
