/*
 * Extends the base enrollment type so its required-field set also flags ProgEOPEligibleDate, on
 * top of whatever fields the base loads.
 */
using System;
using System.Xml.Serialization;
using PlusCommon;
using PlusBusiCommon;
using PlusBusi;

namespace BRIROZO {
    [Serializable]
    [XmlType("BRIROZO.cClientEnroll")]
    public partial class cClientEnroll : PlusBusi.cClientEnroll {
        #region constructors

        public cClientEnroll() : base() {
        }


        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) 
            : base(oJurInfo, oConfigInfo) {
        }
        #endregion

        #region field support functions

        /// <summary>
        /// The base call comes first, so the added field is set only after the base has loaded its
        /// own required fields.
        /// </summary>
        public override void LoadRequiredClientEnrollFields() {
            base.LoadRequiredClientEnrollFields();
            SetRequiredField("ProgEOPEligibleDate", true);
        }
        #endregion
    }
}
