/*
 * Links an email report type to one event log code.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEmailReportTypeEventCodeXREF
    {
        public int EmailReportTypeID { get; set; }
        public int EventLogCodeID { get; set; }
    }
}
