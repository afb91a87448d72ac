/*
 * Pairs a bill code ID with its description; the BillCode entity links the code to repair codes.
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
    public class BillCodeDO
    {
        #region Public Properties
        public int BillCodeID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class BillCode : BillCodeDO
    {
        /// <summary>
        /// Starting RepairCodes as an empty list lets callers add repair codes right after
        /// construction.
        /// </summary>
        public BillCode() : base()
        {
            this.RepairCodes = new List<RepairCode>();
        }
        public virtual ICollection<RepairCode> RepairCodes { get; set; }
    }
}
