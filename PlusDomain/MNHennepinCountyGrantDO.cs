/*
 * Tracks a grant's remaining total, its amount per client, its payment type and its start and end
 * dates. It also links the grant to client enrollments, which the constructor starts as an empty
 * list.
 */
using PlusCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class MNHennepinCountyGrantDO
    {
        #region Public Properties
        public int HennepinCountyGrantID { get; set; }
        /// <summary>
        /// Both amounts are whole ints, and nothing here takes the per-client amount off the
        /// remaining total. EndDate may be null when no end is set.
        /// </summary>
        public int GrantAmountRemaining { get; set; }
        public int GrantAmountPerClient { get; set; }
        public int PaymentTypeID { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime? EndDate { get; set; }
        #endregion
    }
    public partial class MNHennepinCountyGrant : MNHennepinCountyGrantDO
    {
        public MNHennepinCountyGrant() : base()
        {
            this.MNClientGrantEnrolls = new List<MNClientGrantEnroll>();
        }
        public virtual ICollection<MNClientGrantEnroll> MNClientGrantEnrolls { get; set; }
    }
}
