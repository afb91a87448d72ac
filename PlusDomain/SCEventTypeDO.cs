/*
 * Holds an event type code as a byte with its description; the SCEventType entity links the type
 * to its cross-reference rows.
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
    public class SCEventTypeDO
    {
        #region Public Properties
        /// <summary>
        /// As a byte, the code can only range from 0 to 255.
        /// </summary>
        public byte SCEventType1 { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class SCEventType : SCEventTypeDO
    {
        public SCEventType() : base()
        {
            // The list starts empty, so callers can add cross-reference rows right away.
            this.SCEventTypeXREFs = new List<SCEventTypeXREF>();
        }
        public virtual ICollection<SCEventTypeXREF> SCEventTypeXREFs { get; set; }
    }
}
