/*
 * Serializable pair of client and vehicle ids with an optional next service date.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class uvw_VehicleNextServiceDO
    {
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public Nullable<System.DateTime> NextServiceDate { get; set; }
    }
}
