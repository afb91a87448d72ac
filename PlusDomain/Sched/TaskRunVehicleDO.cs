/*
 * Serializable flat vehicle row with location, client, vehicle and task ids, vehicle details and a
 * ModDt stamp.
 */
namespace PlusDomain.Sched
{
    using System;
    
    /// <summary>
    /// Unlike most types here, it is not partial, so all its members sit in this one declaration.
    /// </summary>
    [Serializable]
    public class TaskRunVehicleDO
    {
        public int JurisdictionID { get; set; }
        public int RegionID { get; set; }
        public int BrandID { get; set; }
        public int ServerTaskID { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public string VIN { get; set; }
        public string LicensePlate { get; set; }
        public string VehMake { get; set; }
        public string VehModel { get; set; }
        public string VehYear { get; set; }
        public string VehState { get; set; }
        public int TaskRunRecordTypeID { get; set; }
        public string VendorRefID { get; set; }
        public System.DateTime ModDt { get; set; }
    }
}
