using System;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>The pick lists the forms offer.</summary>
    [Serializable]
    public class cList : cPlusBusiBase
    {
        public cList() { }

        public cList(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>The report states a report list can be filtered by.</summary>
        public virtual List<cTupleID> GetReportStatusTypeList()
        {
            List<cTupleID> oList = new List<cTupleID>();
            foreach (ReportStatusID eStatus in Enum.GetValues(typeof(ReportStatusID)))
                oList.Add(new cTupleID(eStatus));
            return oList;
        }

        /// <summary>Appointment lengths in quarter hours, up to four hours.</summary>
        public virtual List<cTupleID> GetDurationList()
        {
            List<cTupleID> oList = new List<cTupleID>();
            for (int iQuarters = 1; iQuarters <= 16; iQuarters++)
                oList.Add(new cTupleID(iQuarters, iQuarters < 4 ? iQuarters * 15 + " min" : (iQuarters / 4.0) + " hr"));
            return oList;
        }
    }
}
