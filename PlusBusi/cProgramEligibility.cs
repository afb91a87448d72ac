/*
 * Turns a state-of-conviction region ID into a short state code, then uses that code to pick the
 * deinstall violation codes that apply; only the MD code gets a non-empty list.
 */
using System.Collections.Generic;


namespace PlusBusi
{
    public class cProgramEligibility : cPlusBusiBase
    {
        public static List<int> GetDeinstallViolationCodes(int iStateOfConvictionID)
        {
            // An ID with no mapping becomes an empty string and falls to the default branch.
            string state = StateOfConvictionIDToString(iStateOfConvictionID);
            switch (state)
            {
                case "MD":
                    return new List<int> { 17, 44, 60, 110 };
                default:
                    // Gives a new empty list rather than null, so callers can loop over it without
                    // a null check.
                    return new List<int> { };
            }
        }

        public static string StateOfConvictionIDToString(int iStateOfConvictionID)
        {
            switch (iStateOfConvictionID)
            {
                case (int)PlusDomain.RegionID.MD_STATE:
                    return "MD";
                case (int)PlusDomain.RegionID.TN_STATE:
                    return "TN";
                case (int)PlusDomain.RegionID.CO_STATE:
                    return "CO";
                case (int)PlusDomain.RegionID.ON_STATE:
                    return "ON";
                // Unmapped IDs give an empty string instead of throwing.
                default:
                    return "";
            }
        }

    }
}
