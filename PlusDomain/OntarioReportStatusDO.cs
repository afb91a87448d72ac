/*
 * Holds an Ontario report status ID and description; the OntarioReportStatu entity links the
 * status to its report details. The constructor starts that list empty.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain
{
    [Serializable]
    public class OntarioReportStatuDO
    {
        #region Public Properties

        public int OntarioReportStatusID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class OntarioReportStatu : OntarioReportStatuDO
    {
        public OntarioReportStatu() : base()
        {
            this.OntarioReportDetails = new List<OntarioReportDetail>();
        }
        public virtual ICollection<OntarioReportDetail> OntarioReportDetails { get; set; }
    }
}
