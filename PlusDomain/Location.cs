/*
 * Location row bound to one jurisdiction through a non-nullable JurisdictionID, with the entity
 * half exposing that Jurisdiction.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class LocationDO
    {
        public int LocationID { get; set; }
        public int JurisdictionID { get; set; }
    }

    public class Location : LocationDO
    {
        public virtual Jurisdiction Jurisdiction { get; set; }
    }
}
