/*
 * Declares a flat client record for a task run. It carries jurisdiction, region, brand, server
 * task and client ids, DLNumber and DLState, name, address and phone fields, and a record type id.
 * DOB and Sex are strings like the other person fields, so they keep whatever text format was
 * stored. The entity adds nothing.
 */
using System;

namespace PlusDomain.Sched
{
    [Serializable]
    public class TaskRunClientDO
    {
        public int JurisdictionID { get; set; }

        public int RegionID { get; set; }

        public int BrandID { get; set; }

        public int ServerTaskID { get; set; }

        public long ClientID { get; set; }

        public string DLNumber { get; set; }

        public string DLState { get; set; }

        public string LastName { get; set; }

        public string FirstName { get; set; }

        public string MidName { get; set; }

        public string Suffix { get; set; }

        public string Addr { get; set; }

        public string City { get; set; }

        public string StateAbbr { get; set; }

        public string ZipCode { get; set; }

        public string Phone { get; set; }

        public string DOB { get; set; }

        public string Sex { get; set; }

        public int TaskRunRecordTypeID { get; set; }

        public string VendorRefID { get; set; }

        public DateTime ModDt { get; set; }
    }

    public class TaskRunClient : TaskRunClientDO
    {

    }
}
