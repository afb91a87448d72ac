/*
 * Extends the base client so that, after the base class loads its get-client fields, four more
 * fields (Cause, Bond, MSL and DISPCode) are set to show.
 */
using System;
using System.Data.SqlClient;
using System.ServiceModel;
using System.Windows.Forms;
using System.Xml.Serialization;
using PlusCommon;
using PlusBusiCommon;
using PlusBusi;


namespace WELSAREN
{
    [Serializable]
    [XmlType("WELSAREN.cClient")]
    public class cClient : PlusBusi.cClient
    {
        public cClient() : base()
        { }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        { }

        public override void LoadGetClientFields()
        {
            // Runs first so the base field setup is in place before the four settings below are
            // applied over it.
            base.LoadGetClientFields();

            base.SetShowField("Cause", true);
            base.SetShowField("Bond", true);
            base.SetShowField("MSL", true);
			base.SetShowField("DISPCode", true);
        }

    }
}
