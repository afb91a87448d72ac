/*
 * Holds a sensor type's ID and description plus a nullable Active flag, so a type can be active,
 * inactive or unmarked. The entity adds nothing.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain.Manu
{
    [Serializable]
    public class SensorTypeDO
    {
        #region Public Properties
        public int SensorTypeID { get; set; }
        public string Description { get; set; }
        public bool? Active { get; set; }
        #endregion
    }
    public partial class SensorType : SensorTypeDO
    {
    }
}
