/*
 * Extends WIReportDO with an EventLog reference and a self link: WIReport2 holds one WIReport, and
 * WIReport1 holds a list that starts empty.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class WIReport : WIReportDO
    {
        public WIReport()
        {
            this.WIReport1 = new List<WIReport>();
        }
    
        public virtual EventLog EventLog { get; set; }
        public virtual ICollection<WIReport> WIReport1 { get; set; }
        public virtual WIReport WIReport2 { get; set; }
    }
}
