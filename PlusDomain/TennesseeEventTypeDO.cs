/*
 * Holds a Tennessee event type ID and description; the TennesseeEventType entity links the type to
 * the report detail lines that use it.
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
    public class TennesseeEventTypeDO
    {
        #region Public Properties
        public int TennesseeEventTypeID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class TennesseeEventType : TennesseeEventTypeDO
    {
        /// <summary>
        /// The list starts empty, so a new type can be enumerated without a null check.
        /// </summary>
        public TennesseeEventType() : base()
        {
            this.TennesseeReportDetails = new List<TennesseeReportDetail>();
        }
        public virtual ICollection<TennesseeReportDetail> TennesseeReportDetails { get; set; }
    }
}
