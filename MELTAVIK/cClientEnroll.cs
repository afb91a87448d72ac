/*
 * Customizes which client enrollment fields are shown for this jurisdiction: the base loads its
 * fields first, then the eligible-date field is hidden and four more fields are shown.
 */
using PlusBusiCommon;
using PlusDataMgr;
using PlusCommon;
using PlusResource;

namespace MELTAVIK
{
    /// <summary>
    /// XmlType keeps the serialized name MELTAVIK.cClientEnroll, so XML from this subclass is told
    /// apart from the base type's.
    /// </summary>
    [System.Serializable]
    [System.Xml.Serialization.XmlType("MELTAVIK.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        public cClientEnroll()
            : base()
        {
        }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        public override void LoadGetClientEnrollFields()
        {
            base.LoadGetClientEnrollFields();
            SetShowFieldNot("ProgEOPEligibleDate");
            // These four field names are looked up as USA-language resource text, so the shown
            // keys are the texts of those resources rather than literal names.
            SetShowField(LangResource("USA").GetTextC(ResTextClient.ResText_2965), true);
            SetShowField(LangResource("USA").GetTextC(ResTextClient.ResText_2966), true);
            SetShowField(LangResource("USA").GetTextC(ResTextClient.ResText_2967), true);
            SetShowField(LangResource("USA").GetTextC(ResTextClient.ResText_2968), true);
        }
    }
}
