/*
 * Holds one detail row of a service test: the parent test ID, type and result IDs, a description,
 * and add and modify stamps. The entity class adds nothing.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class ServiceTestDetailDO
    {
        #region Public Properties
        public int ServiceTestDetailID { get; set; }
        public int ServiceTestID { get; set; }
        public int TypeID { get; set; }
        public int ResultID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// None of the four stamp fields can be null; an unset stamp reads as 0 or
        /// DateTime.MinValue.
        /// </summary>
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        #endregion
    }
    public partial class ServiceTestDetail : ServiceTestDetailDO
    {
    }
}
