using System;

using System.Xml.Serialization;

using PlusCommon;
using PlusBusiCommon;

namespace BRIROZO
{
    /// <summary>
    /// A distinct XML type name keeps this class separate from the base cClient when serialized.
    /// </summary>
    [XmlTypeAttribute("BRIROZO.cClient")]
    [Serializable()]
    public class cClient : PlusBusi.cClient
    {
        public cClient() : base() { }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public override void LoadRequiredClientFields()
        {
            // The base list loads first, so the eligibility date is added on top of the standard
            // required fields rather than being overwritten by them.
            base.LoadRequiredClientFields();
            SetRequiredField("ProgEOPEligibleDate", true);
        }

        // Override the base class to set the desired required fields
        public override void LoadRequiredServiceClientFields()
        {
            base.LoadRequiredClientFields();
            SetRequiredField("ProgEOPEligibleDate", true);
        }
    }
}
