/*
 * Describes one bottle of solution at a location: maker, product code, lot and bottle numbers,
 * manufacture and expiry dates, and when it was opened and disposed of, with add and modify
 * stamps. The Solution entity adds the related Location and two WebUser references.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class SolutionDO
    {
        #region Public Properties
        public int SolutionID { get; set; }
        public int LocationID { get; set; }
        public int PCID { get; set; }
        public DateTime ManufactureDate { get; set; }
        public DateTime ExpirationDate { get; set; }
        public string Manufacturer { get; set; }
        public string ProductCode { get; set; }
        public string LotNumber { get; set; }
        public string BottleNumber { get; set; }
        /// <summary>
        /// SolutionValue is a byte, so it holds 0 to 255.
        /// </summary>
        public Byte SolutionValue { get; set; }
        public DateTime OpenDT { get; set; }
        /// <summary>
        /// Only DisposeDT is nullable, so a bottle still in use can lack a dispose time while every
        /// other date always has a value.
        /// </summary>
        public DateTime? DisposeDT { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        #endregion
    }
    public partial class Solution : SolutionDO
    {
        public virtual Location Location { get; set; }
        /// <summary>
        /// Nothing in this class fixes which ID field WebUser follows and which one WebUser1
        /// follows.
        /// </summary>
        public virtual WebUser WebUser { get; set; }
        public virtual WebUser WebUser1 { get; set; }
    }
}
