/*
 * Records one repair on a unit: its date, repair code and optional detail, comment, warranty and
 * routine flags, failure code and assembly flag, with add and modify stamps. The entity adds the
 * related RepairCode and RepairCodeDetail objects.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class RepairDO
    {
        #region Public Properties
        public int RepairID { get; set; }
        public DateTime? RepairDT { get; set; }
        public int UnitID { get; set; }
        public int RepairCodeID { get; set; }
        /// <summary>
        /// RepairCodeDetailID is nullable, so a repair can name a repair code without any detail.
        /// </summary>
        public int? RepairCodeDetailID { get; set; }
        public string Comment { get; set; }
        public bool? InWarranty { get; set; }
        public bool? Routine { get; set; }
        /// <summary>
        /// AddBy and ModBy are non-nullable decimals, unlike the int IDs around them.
        /// </summary>
        public decimal AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public decimal ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public int? FailureCodeID { get; set; }
        public bool? IsAssembly { get; set; }
        #endregion
    }
    public partial class Repair : RepairDO
    {
        public virtual RepairCode RepairCode { get; set; }
        public virtual RepairCodeDetail RepairCodeDetail { get; set; }
    }
}
