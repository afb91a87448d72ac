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
    /// The XmlType name keeps this subclass distinct from the base cClientEnroll during XML
    /// serialization.
    /// </summary>
    [Serializable]
    [XmlTypeAttribute("VALTAVIA.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        #region Constructors
        public cClientEnroll() : base() { }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }
        #endregion

        public override void LoadRequiredClientEnrollFields()
        {
            // Base fields load first, then Sex is marked required, so enrollment records demand it
            // on top of the standard set.
            base.LoadRequiredClientEnrollFields();
            //Add the required fields you want to the method below the base method call
            this.SetRequiredField("Sex", true);
        }

    }
}
