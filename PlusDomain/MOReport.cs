/*
 * Extends MOReportDO with Client and EventLog references and an MOErrors list that the constructor
 * starts empty.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class MOReport : MOReportDO
    {
        public MOReport()
        {
            this.MOErrors = new List<MOError>();
        }
    
        public virtual Client Client { get; set; }
        public virtual EventLog EventLog { get; set; }
        public virtual ICollection<MOError> MOErrors { get; set; }
    }
}
