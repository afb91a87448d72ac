/*
 * Holds a location type's ID and name, and extends it into LocationType, which holds the locations
 * of that type.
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
    public class LocationTypeDO
    {
        #region Public Properties
        public int LocationTypeId { get; set; }
        public string LocationType1 { get; set; }
        #endregion
    }
    public partial class LocationType : LocationTypeDO
    {
        public LocationType() : base()
        {
            // Because the list starts empty, a new type can be counted or enumerated without a
            // null check.
            this.Locations = new List<Location>();
        }
        public virtual ICollection<Location> Locations { get; set; }
    }
}
