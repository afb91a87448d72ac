/*
 * Pairs a report type ID with its description; the ReportType entity links the type to its
 * reports. The constructor starts that list empty, so it is never null after construction.
 */
using PlusCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class ReportTypeDO
    {
        #region Public Properties
        public int ReportTypeID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class ReportType : ReportTypeDO
    {
        public ReportType() : base()
        {
            this.Reports = new List<Report>();
        }
        public virtual ICollection<Report> Reports { get; set; }
    }
}
