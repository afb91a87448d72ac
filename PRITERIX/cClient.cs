/*
 * Extends the base client so that loading the fields required for a service also marks Sex and
 * DLState as required; everything else comes from the base class.
 */
using System;
using System.Xml.Serialization;
using System.Security.Cryptography;
using PlusCommon;
using PlusBusiCommon;
using PlusDataMgr;
using PlusBusi;
using PlusDomain;
using PlusDataTransfer;

namespace PRITERIX
{
    [XmlType("PRITERIX.cClient")]
    [Serializable()]
    public class cClient : PlusBusi.cClient
    {
        public cClient()
          : base()
        {

        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
          : base(oJurInfo, oConfigInfo)
        {

        }

        public override void LoadGetClientFields()
        {
            base.LoadGetClientFields();
        }

        public override void LoadRequiredServiceClientFields()
        {
            base.LoadRequiredServiceClientFields();
            // Set after the base call, so these two are added to whatever required set the base
            // has just built.
            SetRequiredField("Sex", true);
            SetRequiredField("DLState", true);

        }

    }
}
