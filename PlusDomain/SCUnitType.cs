using System;
using System.ComponentModel.DataAnnotations.Schema;

namespace PlusDomain
{
    /// <summary>The model name SC reports give a unit type.</summary>
    [Serializable]
    public class SCUnitType
    {
        public int SCUnitTypeID { get; set; }
        public int? UnitTypeID { get; set; }
        [Column("SCUnitType")]
        public string SCUnitType1 { get; set; }
    }
}
