using System;
using System.Xml.Serialization;


//Plus Namespaces:
using VALTAVIA;
using PlusBusi;
using PlusBusiCommon;
using PlusCommon;

namespace VALTAVIA
{
    /// <summary>
    /// The XmlType name keeps this subclass distinct from the base cClient when records are
    /// serialized.
    /// </summary>
    [Serializable]
    [XmlTypeAttribute("VALTAVIA.cClient")]
    public class cClient : PlusBusi.cClient
    {
        #region Constructors
        public cClient() : base() { }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }
        #endregion

        public override void LoadRequiredClientFields()
        {
            // The base call must come first so the standard required fields are loaded before Sex
            // is added; calling it afterwards could replace or drop that addition.
            base.LoadRequiredClientFields();
            //Add the required fields you want to the method below the base method call
            this.SetRequiredField("Sex", true);
        }

    }
}
