/*
 * Extends the base client type so that both its client and service-client required-field sets also
 * flag ProgEOPEligibleDate as required. The constructors only pass their arguments to the base.
 */
using System;
using System.Xml.Serialization;
using PlusCommon;
using PlusBusiCommon;
using PlusBusi;

namespace BRIROZO {
    [Serializable]
    [XmlType("BRIROZO.cClient")]
    public partial class cClient : PlusBusi.cClient {

        #region constructors
        public cClient() : base() {
        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) 
            : base(oJurInfo, oConfigInfo) {
        }
        #endregion

        #region field support functions

        /// <summary>
        /// Runs the base loading first, then calls SetRequiredField with true for
        /// ProgEOPEligibleDate after the base set is loaded.
        /// </summary>
        public override void LoadRequiredClientFields() {
            base.LoadRequiredClientFields();
            SetRequiredField("ProgEOPEligibleDate", true);
        }

        /// <summary>
        /// Makes the same addition as the client set, applied here to the service-client set.
        /// </summary>
        public override void LoadRequiredServiceClientFields() {
            base.LoadRequiredServiceClientFields();
            SetRequiredField("ProgEOPEligibleDate", true);
        }
        #endregion
    }
}
