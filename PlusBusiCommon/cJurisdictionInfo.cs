/*
 * Identifies the jurisdiction a business object works in, along with its default language. When no
 * language is given, the default is English.
 */
using System;
using PlusCommon;
using PlusDomain;

namespace PlusBusiCommon
{
    /// <summary>The jurisdiction a business object works in, and that jurisdiction's default language.</summary>
    [Serializable]
    public class cJurisdictionInfo
    {
        public JurisdictionID JurisdictionID { get; set; }
        public LanguageID LanguageDefault { get; set; } = LanguageID.English;

        /// <summary>
        /// With no arguments, JurisdictionID keeps its enum default until it is set, and
        /// LanguageDefault stays English.
        /// </summary>
        public cJurisdictionInfo()
        {
        }

        public cJurisdictionInfo(JurisdictionID eJurisdictionID, LanguageID eLanguageDefault = LanguageID.English)
        {
            JurisdictionID = eJurisdictionID;
            LanguageDefault = eLanguageDefault;
        }
    }
}
