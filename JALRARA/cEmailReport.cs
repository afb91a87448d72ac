using System;
using System.Collections.Generic;
using PlusBusiCommon;
using System.Xml.Serialization;

using PlusBusi;
using System.Net.Mail;
using PlusDataTransfer;

namespace JALRARA
{
    /// <summary>
    /// Used to send emails or faxes
    /// </summary>
    [Serializable]
    [XmlType("JALRARA.cEmailReport")]
    public class cEmailReport : PlusBusi.cEmailReport
    {
        /// <summary>
        /// Public constructor
        /// </summary>
        public cEmailReport()
            : base()
        {
        }
        /// <summary>
        /// Initialize object
        /// </summary>
        /// <param name="oJurInfo">Jurisdictional information</param>
        public cEmailReport(cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// Region-specific event-log lookup; virtual so a further override can supply the query.
        /// Callers get null, not an empty list, so they must check for null before iterating.
        /// </summary>
        public virtual List<cEmailReport_InstantEventLog_Result> GetInstantEventLogs_TODO()
        {
            // Nothing is queried yet, so no event log is ever returned here.
            return null;
        }
    }
}
