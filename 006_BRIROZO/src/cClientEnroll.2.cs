using System;

using System.Xml.Serialization;

using PlusCommon;
using PlusBusiCommon;

namespace BRIROZO
{
    /// <summary>
    /// A distinct XML type name keeps this class separate from the base cClientEnroll when
    /// serialized.
    /// </summary>
    [XmlTypeAttribute("BRIROZO.cClientEnroll")]
    [Serializable()]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        public cClientEnroll() : base() { }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public override void LoadRequiredClientEnrollFields()
        {
            // The base list loads first, so the eligibility date requirement is set last and stays
            // in force.
            base.LoadRequiredClientEnrollFields();
            SetRequiredField("ProgEOPEligibleDate", true);
        }
    }
}
