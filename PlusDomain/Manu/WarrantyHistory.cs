/*
 * Records a warranty date change for a unit: the old and new dates, a void flag and audit stamps,
 * with a derived class that adds nothing.
 */
using System;
namespace PlusDomain.Manu
{
    [Serializable]
    public class WarrantyHistoryDO
    {
        public int WarrantyHistoryID { get; set; }
        public int UnitID { get; set; }
        public Nullable<DateTime> OldWarrantyDate { get; set; }
        public Nullable<DateTime> NewWarrantyDate { get; set; }
        /// <summary>
        /// A plain bool, so a new record starts as not voided.
        /// </summary>
        public bool Voided { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public Nullable<DateTime> WarrantyDateDT { get; set; }
    }
    public class WarrantyHistory : WarrantyHistoryDO
    {
    }
}
