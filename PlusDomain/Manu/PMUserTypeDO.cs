/*
 * Defines a serializable lookup of an ID and description, and a subclass that links each user type
 * to the PMUser records in its collection.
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
    public class PMUserTypeDO
    {
        #region Public Properties
        public int PMUserTypeID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class PMUserType : PMUserTypeDO
    {
        public PMUserType() : base()
        {
            // The list is created here so callers can add users to a new instance without a null
            // check.
            this.PMUsers = new List<PMUser>();
        }
        public virtual ICollection<PMUser> PMUsers { get; set; }
    }
}
