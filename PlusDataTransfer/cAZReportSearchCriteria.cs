/*
 * Serializable filter for AZ reports by client id, name and four dates. The dates are not
 * nullable, so an unset date is DateTime.MinValue.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAZReportSearchCriteria
    {
        public long ClientID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public DateTime BeginDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime ServiceDate { get; set; }
        public DateTime SendDate { get; set; }
    }
}
