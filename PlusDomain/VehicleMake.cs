/*
 * A serializable vehicle make record with an ID and a description; the subclass adds nothing.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class VehicleMakeDO
    {
        public int VehicleMakeID { get; set; }
        public string Description { get; set; }
    }

    public class VehicleMake : VehicleMakeDO
    {
    }
}
