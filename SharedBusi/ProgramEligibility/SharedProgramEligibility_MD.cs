/*
 * Decides whether a device may be uninstalled under this program: not before the program end date,
 * and not while violations exist. Violations come from two sources, a retest check for CYDEZO
 * devices and a match of events against ViolationEventCodes, and both end up in
 * out_ViolationEvents. When any violation is found, the program end date is moved to 90 days after
 * the latest one and written back through the ref argument.
 */
using System;
using System.Linq;
using System.Collections.Generic;

namespace SharedBusi.ProgramEligibility
{
    public class SharedProgramEligibility_MD : SharedProgramEligibility_Base
    {
        const int k_DaysToExtendOnViolation = 90;

        public override bool RequiresDeinstallCheck()
        {
            return true;
        }

        /// <summary>
        /// Check if eligible for deinstall based on the program end date and violations:
        /// </summary>
        public override SharedProgramEligibilityHelper.eDeinstallEligibilityResult EligibleForDeinstall(ref SharedProgramEligibilityHelper.SharedProgramEligibility_DeinstallDR oDeinstallDR)
        {

            InitDeinstall(ref oDeinstallDR);

            // Compared with local time; an end date equal to or before now lets the check
            // continue.
            if (oDeinstallDR.ProgramEndDate > DateTime.Now)
            {
                return SharedProgramEligibilityHelper.eDeinstallEligibilityResult.INELIGIBLE_TO_DEINSTALL_PROGDATE;
            }

            bool isInViolation = false;
            DateTime lastViolationDate = DateTime.MinValue;

            // Only CYDEZO adds retest violations here; GUARDIAN and any other company rely on
            // the event code list alone.
            switch (oDeinstallDR.CompanyID)
            {
                case Enums.eCompanyID.CYDEZO:
                    CheckViolationsCydezo(ref oDeinstallDR);
                    break;
                case Enums.eCompanyID.GUARDIAN:
                    break;
            }

            // Events already in the list, such as those added by the CYDEZO check, count toward
            // the latest violation date.
            foreach (SharedProgramEligibilityHelper.DeviceEvent ev in oDeinstallDR.out_ViolationEvents)
            {
                isInViolation = true;
                lastViolationDate = (lastViolationDate < ev.EventDt) ? ev.EventDt : lastViolationDate;
            }

            foreach (SharedProgramEligibilityHelper.DeviceEvent ev in oDeinstallDR.EventsToCheck)
            {
                if (oDeinstallDR.ViolationEventCodes.Contains(ev.EventCode))
                {
                    isInViolation = true;
                    lastViolationDate = (lastViolationDate < ev.EventDt) ? ev.EventDt : lastViolationDate;
                    oDeinstallDR.out_ViolationEvents.Add(ev);
                }
            }

            if (isInViolation)
            {
                // For example, a latest violation at noon on day 10 moves the end date to noon on
                // day 100, replacing the previous end date.
                oDeinstallDR.ProgramEndDate = lastViolationDate.AddDays(k_DaysToExtendOnViolation);
                return SharedProgramEligibilityHelper.eDeinstallEligibilityResult.INELIGIBLE_TO_DEINSTALL_VIOLATIONS;
            }

            return SharedProgramEligibilityHelper.eDeinstallEligibilityResult.OK_TO_DEINSTALL;

        }
        
        // Driving retest check: a brac reading above .04 is a violation unless a passing test (below .025) follows within 11 minutes
        private void CheckViolationsCydezo(ref SharedProgramEligibilityHelper.SharedProgramEligibility_DeinstallDR oDeinstallDR)
        {
            IEnumerable<SharedProgramEligibilityHelper.DeviceEvent> DrivingEvents = oDeinstallDR.EventsToCheck.Where(x => x.EventCode == 1007 && x.EventValue > 0.04);
            foreach (SharedProgramEligibilityHelper.DeviceEvent oEvent in DrivingEvents)
            {
                List<int> BracTestCodes = new List<int>();
                BracTestCodes.AddRange(new int[] { 1000, 1007, 1008 });
                // Both time bounds are strict: a passing reading 5 minutes after the failed one
                // clears it, but one exactly 11 minutes after does not, and a reading at the same
                // instant does not count. The failed event itself can never match, because its
                // value is above 0.025.
                var QCBrac = oDeinstallDR.EventsToCheck.Where(x => 
                    BracTestCodes.Contains(x.EventCode) && 
                    x.EventDt > oEvent.EventDt && 
                    x.EventDt < oEvent.EventDt.AddMinutes(11) &&
                    x.EventValue < 0.025).OrderBy(x => x.EventDt);
                if (QCBrac.Count() == 0)
                {
                    oDeinstallDR.out_ViolationEvents.Add(oEvent);
                }
            }
        }
    }
}
