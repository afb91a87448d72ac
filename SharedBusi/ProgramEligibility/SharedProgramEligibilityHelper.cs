using System;
using System.Collections.Generic;

namespace SharedBusi
{
    public static class Enums
    {
        /// <summary>The device maker whose retest rules apply (numbers as the handset's manufacturing config).</summary>
        public enum eCompanyID
        {
            CYDEZO = 1,
            GUARDIAN = 3
        }
    }
}

namespace SharedBusi.ProgramEligibility
{
    /// <summary>The data the program-eligibility rules take and give back.</summary>
    public static class SharedProgramEligibilityHelper
    {
        /// <summary>
        /// Outcome of a deinstall check. The callers name the three outcomes in three ways, so each
        /// name stands for its outcome: allowed; program still running (the end date is asked);
        /// violations found (ProgramEndDate was moved and out_ViolationEvents holds them).
        /// </summary>
        public enum eDeinstallEligibilityResult
        {
            OK_TO_DEINSTALL = 0,
            Eligible = OK_TO_DEINSTALL,
            PASSFAILEDEVENTS = OK_TO_DEINSTALL,
            INELIGIBLE_TO_DEINSTALL_PROGDATE = 1,
            ProgramDurationUnknown = INELIGIBLE_TO_DEINSTALL_PROGDATE,
            NO_EVENT_LOG = INELIGIBLE_TO_DEINSTALL_PROGDATE,
            NeedsOverride = INELIGIBLE_TO_DEINSTALL_PROGDATE,
            INELIGIBLE_TO_DEINSTALL_VIOLATIONS = 2,
            LocalEligible = INELIGIBLE_TO_DEINSTALL_VIOLATIONS,
            PASSEDCLEANPROGRAM = INELIGIBLE_TO_DEINSTALL_VIOLATIONS,
            Ineligible = INELIGIBLE_TO_DEINSTALL_VIOLATIONS
        }

        /// <summary>One event of the handset's log: code, measured value (BrAC) and time.</summary>
        public class DeviceEvent
        {
            public int EventCode { get; set; }
            public double EventValue { get; set; }
            public DateTime EventDt { get; set; }

            public DeviceEvent(int iEventCode, double dEventValue, DateTime dtEvent)
            {
                EventCode = iEventCode;
                EventValue = dEventValue;
                EventDt = dtEvent;
            }
        }

        public class SharedProgramEligibility_InstallDR
        {
        }

        public class SharedProgramEligibility_DeinstallDR
        {
            public DateTime ProgramEndDate { get; set; }
            public Enums.eCompanyID CompanyID { get; set; }
            public string sDriversLicense { get; set; }
            public List<DeviceEvent> EventsToCheck { get; set; } = new List<DeviceEvent>();
            public List<int> ViolationEventCodes { get; set; } = new List<int>();
            public List<DeviceEvent> out_ViolationEvents { get; set; } = new List<DeviceEvent>();
        }
    }
}
