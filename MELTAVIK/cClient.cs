/*
 * Customizes the PlusBusi client for this jurisdiction: the constructors pass straight to the
 * base, field editing and display are adjusted after the base setup, and a fixed lockout report
 * address is supplied.
 */
using System;
using System.Linq;
using System.Xml.Serialization;
using PlusBusiCommon;
using PlusResource;
using PlusDataMgr;
using PlusCommon;

namespace MELTAVIK
{
    /// <summary>
    /// XmlType keeps the serialized name MELTAVIK.cClient, so XML written by this subclass is told
    /// apart from the base type's.
    /// </summary>
    [Serializable]
    [XmlType("MELTAVIK.cClient")]
    public class cClient : PlusBusi.cClient
    {
        public cClient()
            : base()
        {
        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        public override void LoadAllowEditClientFields()
        {
            base.LoadAllowEditClientFields();
            // The Contains check keeps the field from being listed twice when the base call has
            // already disabled it.
            if (!m_aDisableEditFields.Contains("ProgEOPEligibleDate"))
            {
                m_aDisableEditFields.Add("ProgEOPEligibleDate");
            }

            // These run after the base call, so these show settings are applied last.
            SetShowField("Period", true);
            SetShowField("InstallFee", true);
            SetShowField("MonitorFee", true);
            SetShowField("RemovalFee", true);
        }

        public override string LockoutReportURL
        {
            get
            {
                return "azreport.aspx?mode=lockout&";
            }
        }
    }
}
