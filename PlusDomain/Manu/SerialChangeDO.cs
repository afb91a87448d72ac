/*
 * Logs one change of a unit's serial number, keeping the old and new serial strings, the time of
 * the change, and add and modify stamps.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class SerialChangeDO
    {
        #region Public Properties
        public int SerialChangeID { get; set; }
        public int UnitID { get; set; }
        public string OldSerial { get; set; }
        public string NewSerial { get; set; }
        /// <summary>
        /// Only SerialChangeDT is nullable; unset stamps read as 0 and DateTime.MinValue.
        /// </summary>
        public DateTime? SerialChangeDT { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        #endregion
    }
    public partial class SerialChange : SerialChangeDO
    {
    }
}
