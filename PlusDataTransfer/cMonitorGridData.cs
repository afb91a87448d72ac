/*
 * Serializable grid row for one web user with contact details and the monitor type and entity as
 * display strings.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMonitorGridData
    {
        public int WebUserID { get; set; }
        public string UserName { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string EmailAddress { get; set; }
        public string Phone { get; set; }
        public string Fax { get; set; }
        /// <summary>
        /// Display text here, whereas cMonitorDetail holds the type as the int MonitorTypeID.
        /// </summary>
        public string MonitorType { get; set; }
        public string EntityName { get; set; }
    }
}
