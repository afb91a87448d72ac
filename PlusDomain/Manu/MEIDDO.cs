/*
 * Holds a chip record for a unit: its MEID and network identifiers, plus three nullable flags for
 * activation, provisioning and suspension.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class MEIDDO
    {
        #region Public Properties
        public int ChipID { get; set; }
        public int? UnitID { get; set; }
        public string MEID1 { get; set; }
        public string NetworkID { get; set; }
        public bool? Activated { get; set; }
        public bool? Provisioned { get; set; }
        public bool? Suspended { get; set; }
        /// <summary>
        /// AddBy and ModBy are decimals here, not ints, and like every field except ChipID they may
        /// be null.
        /// </summary>
        public decimal? AddBy { get; set; }
        public DateTime? AddDT { get; set; }
        public decimal? ModBy { get; set; }
        public DateTime? ModDT { get; set; }
        #endregion
    }
    public partial class MEID : MEIDDO
    {
    }
}
