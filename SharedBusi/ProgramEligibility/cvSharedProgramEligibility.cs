/*
 * Chooses program-eligibility rules by a client's reporting state. The factory returns the MD
 * subclass for "MD" and the base class for any other state. The base class approves every install
 * and deinstall and reports that neither needs a check. Subclasses override its virtual methods.
 */
using System;
using System.Collections.Generic;
using static SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper;

namespace SharedBusi.ProgramEligibility
{
    public static class SharedProgramEligibilityFactory
    {
        public static SharedProgramEligibility_Base GetProgramEligibilityObject(string sClientReportingState = "")
        {
            // ToUpper makes the match case-insensitive, so "md" also gets the MD rules; the empty
            // default falls to the base class.
            switch (sClientReportingState.ToUpper())
            {
                case "MD":
                    return new SharedProgramEligibility_MD();
                default:
                    return new SharedProgramEligibility_Base();
            }
        }
    }

    public class SharedProgramEligibility_Base
    {
        public virtual bool EligibleForInstall(SharedProgramEligibility_InstallDR oInstallDR)
        {
            return true;
        }

        public virtual bool RequiresInstallCheck()
        {
            return false;
        }

        /// <summary>
        /// The ref parameter lets overrides write results, such as violation events, back into the
        /// caller's record.
        /// </summary>
        public virtual eDeinstallEligibilityResult EligibleForDeinstall(ref SharedProgramEligibility_DeinstallDR oDeinstallDR)
        {
            return eDeinstallEligibilityResult.OK_TO_DEINSTALL;
        }

        public virtual bool RequiresDeinstallCheck()
        {
            return false;
        }

        /// <summary>
        /// Replaces out_ViolationEvents with a new empty list, dropping any earlier entries.
        /// </summary>
        protected void InitDeinstall(ref SharedProgramEligibility_DeinstallDR oDeinstallDR)
        {
            oDeinstallDR.out_ViolationEvents = new List<DeviceEvent>();
        }
    }
}
