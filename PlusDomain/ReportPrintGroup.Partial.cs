/*
 * Declares a report print group with a description and the Reports referring to it. The
 * constructor starts that collection empty, so it is never null.
 */
namespace PlusDomain
{
    using System;
    using System.Collections.Generic;

    [Serializable]
    public class ReportPrintGroupDO
    {
        public int ReportPrintGroupID { get; set; }

        public string Description { get; set; }
    }

    public class ReportPrintGroup : ReportPrintGroupDO
    {
        public ReportPrintGroup()
        {
            this.Reports = new List<Report>();
        }

        // Referenced-By Tables
        public virtual ICollection<Report> Reports { get; set; }
    }
}
