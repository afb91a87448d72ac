/*
 * Logs a change in a unit's ownership status from an old status ID to a new one, with the time of
 * the change and add and modify stamps.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class OwnStatusHistoryDO
    {
        #region Public Properties
        public int OwnStatusHistoryID { get; set; }
        public int UnitID { get; set; }
        public int OldOwnStatusID { get; set; }
        public int NewOwnStatusID { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public DateTime? OwnStatusHistoryDT { get; set; }
        #endregion
    }
    public partial class OwnStatusHistory : OwnStatusHistoryDO
    {
        /// <summary>
        /// There are two OwnStatu references for the two status IDs, and nothing in this class says
        /// which one follows OldOwnStatusID and which follows NewOwnStatusID.
        /// </summary>
        public virtual OwnStatu OwnStatu { get; set; }
        public virtual OwnStatu OwnStatu1 { get; set; }
    }
}
