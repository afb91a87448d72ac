/*
 * Reads the cross-reference rows that tie one email report type to event log codes through the
 * PlusBaseDB context. It copies each row's two IDs into a new cEmailReportTypeEventCodeXREF and
 * returns them in the order the query yields them.
 */
using PlusCommon;
using PlusDataMgr.PlusBaseContext;
using PlusDataTransfer;
using System.Collections.Generic;
using System.Linq;

namespace PlusDataMgr
{
    public class cEmailReportTypeEventCodeXREFMgr : cDataMgrBase
    {
        public cEmailReportTypeEventCodeXREFMgr(cConfigInfo oConfigInfo,
                                            string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        public List<cEmailReportTypeEventCodeXREF> GetEmailReportTypeEventCodeXREFs(int iEmailReportTypeID)
        {
            List<cEmailReportTypeEventCodeXREF> ccERTECs = new List<cEmailReportTypeEventCodeXREF>();

            using (var dc = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusEmailReportTypeEventCodeXREF> erecxs = new List<PlusEmailReportTypeEventCodeXREF>();
                // The query runs, and ToList materializes the rows before the context is disposed
                // at the end of the using block; a type ID with no rows gives an empty list, not
                // null.
                erecxs = dc.PlusEmailReportTypeEventCodeXREFs.Where(erX => erX.EmailReportTypeID == iEmailReportTypeID)
                    .ToList();
                foreach (var erecx in erecxs)
                {
                    cEmailReportTypeEventCodeXREF cERECX = new cEmailReportTypeEventCodeXREF();
                    cERECX.EmailReportTypeID = erecx.EmailReportTypeID;
                    cERECX.EventLogCodeID = erecx.EventLogCodeID;
                    ccERTECs.Add(cERECX);
                }
            }

            return ccERTECs;
        }

    }
}
