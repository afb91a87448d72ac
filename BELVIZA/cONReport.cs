using System;
using System.Collections.Generic;
using System.Linq;
using LSA_DeviceCommon;
using PlusDomain;

namespace BELVIZA
{
    /// <summary>
    /// Searches a downloaded event log for what ends an Ontario client's failure-free period: the
    /// limits are the settings cAppConfig reads (BrAC limit, hours between failures, months looked
    /// back).
    /// </summary>
    public class cONReport
    {
        private readonly cAppConfig m_oConfig = new cAppConfig();

        private IEnumerable<cEventlogFileDetailDR> Events(cEventlogFileDR oLog, params EventLogCodeID[] aCodes)
        {
            DateTime dSince = m_oConfig.MonthsPerformanceFailureFree > 0 ? DateTime.Now.AddMonths(-m_oConfig.MonthsPerformanceFailureFree) : DateTime.MinValue;
            return oLog.EventLogDetails.Where(x => x.EventDt >= dSince && aCodes.Contains((EventLogCodeID)x.EventCode));
        }

        private IEnumerable<cEventlogFileDetailDR> BracFails(cEventlogFileDR oLog)
        {
            return Events(oLog, EventLogCodeID.BreathTestFail, EventLogCodeID.InitialBreathTestFail, EventLogCodeID.StartFail, EventLogCodeID.HighBrAC)
                .Where(x => x.EventValue >= m_oConfig.BracFailLimit);
        }

        /// <summary>A breath test at or above the BrAC limit.</summary>
        public bool SearchForBracFails(cEventlogFileDR oLog)
        {
            return BracFails(oLog).Any();
        }

        /// <summary>Two such tests within the set hours of each other.</summary>
        public bool SearchForBracFourHourFails(cEventlogFileDR oLog)
        {
            List<DateTime> aTimes = BracFails(oLog).Select(x => x.EventDt).OrderBy(x => x).ToList();
            return aTimes.Zip(aTimes.Skip(1), (a, b) => b - a).Any(x => x.TotalHours <= m_oConfig.Failure07Hours);
        }

        public bool SearchForRetestFails(cEventlogFileDR oLog)
        {
            return Events(oLog, EventLogCodeID.RetestFail).Any();
        }

        public bool SearchForRetestSkips(cEventlogFileDR oLog)
        {
            return Events(oLog, EventLogCodeID.RetestMissed, EventLogCodeID.RandomRetestSkip, EventLogCodeID.MissedRetestViolation, EventLogCodeID.RetestRefused).Any();
        }

        public bool SearchForTampers(cEventlogFileDR oLog)
        {
            return Events(oLog, EventLogCodeID.TamperingAttempt, EventLogCodeID.DisconnectViolation, EventLogCodeID.HolderDisconnectViolation).Any();
        }
    }
}
