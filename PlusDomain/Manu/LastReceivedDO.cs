/*
 * Holds a receive record for a unit: when and where the unit was received and when the row was
 * added. Only ReceiveID and AddDT are non-nullable, so unit, location and receive time may be
 * missing.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class LastReceivedDO
    {
        #region Public Properties
        public int ReceiveID { get; set; }
        public int? UnitID { get; set; }
        public DateTime? ReceiveDT { get; set; }
        public DateTime AddDT { get; set; }
        public int? LocationID { get; set; }
        #endregion
    }
    public partial class LastReceived : LastReceivedDO
    {
    }
}
