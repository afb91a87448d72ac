/*
 * Specializes the shared PlusBusi client for PRINOLIX, keeping both base constructors and
 * overriding two properties: a fixed lockout report address and program-start verification always
 * on.
 */
using System;
using System.Xml.Serialization;
using PlusBusi;
using PlusCommon;
using PlusBusiCommon;

namespace PRINOLIX
{
    [Serializable, XmlType("PRINOLIX.cClient")]
    public class cClient : PlusBusi.cClient
    {
        #region Constructor(s)
        public cClient() : base() { }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo) { }
        #endregion

        #region PDF methods
        /// <summary>
        /// Ends with an ampersand, so text appended to it reads as further query parameters.
        /// </summary>
        public override string LockoutReportURL { get { return "client.aspx?mode=lockout&"; } }

        public override bool VerifyProgramStart { get { return true; } }
        #endregion
    }
}
