/*
 * Links a report to a location, with a manager-only flag, an optional ServiceID, a copy count and
 * audit stamps. ReportXREF adds references to Location, Report, Service and two WebUser
 * properties.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// ReportXREF Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ReportXREFDO
    {
        public int ReportXREFID { get; set; }
        public int ReportID { get; set; }
        public int LocationID { get; set; }
        public bool MgrOnly { get; set; }
        public int? ServiceID { get; set; }
        /// <summary>
        /// This is a byte, so the copy count is limited to 0 through 255.
        /// </summary>
        public byte Copies { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
    }

    /// <summary>
    /// ReportXREF Domain Object, used for data entry.
    /// </summary>
    public class ReportXREF : ReportXREFDO
    {
        public virtual Location Location { get; set; }
        public virtual Report Report { get; set; }
        public virtual WebUser WebUser { get; set; }
        public virtual WebUser WebUser1 { get; set; }
        public virtual Service Service { get; set; }
    }
}
