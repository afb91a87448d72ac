/*
 * Holds a repair row together with its repair code detail description and a MaxRepair date, so one
 * record carries both the repair and those lookup values. The entity adds nothing.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class LatestEPROMDO
    {
        #region Public Properties
        public int RepairID { get; set; }
        public int UnitID { get; set; }
        public int RepairCodeID { get; set; }
        public int? RepairCodeDetailID { get; set; }
        public DateTime? RepairDT { get; set; }
        public string Comment { get; set; }
        /// <summary>
        /// MaxRepair is a nullable date kept beside RepairDT; nothing in this class computes it.
        /// </summary>
        public DateTime? MaxRepair { get; set; }
        public string RepairCodeDetailDescription { get; set; }
        #endregion
    }
    public partial class LatestEPROM : LatestEPROMDO
    {
    }
}
