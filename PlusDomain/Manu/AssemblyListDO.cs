/*
 * Records how many parts of an assembly type a unit type uses and whether they are required. Every
 * field but the ID is nullable, so the quantity and the requirement can be unknown.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class AssemblyListDO
    {
        #region Public Properties
        public int AssemblyListID { get; set; }
        public int? UnitTypeID { get; set; }
        public int? AssemblyTypeID { get; set; }
        public int? Quantity { get; set; }
        public bool? Required { get; set; }
        #endregion
    }
    public partial class AssemblyList : AssemblyListDO
    {
    }
}
