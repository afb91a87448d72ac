/*
 * Serializable row of vehicle odometer history, with edit, vehicle and reading details.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class uvw_VehicleOdometerHistoryDO
    {
        public Nullable<long> EditID { get; set; }
        public string EditType { get; set; }
        public Nullable<int> VehicleAuditId { get; set; }
        public Nullable<long> ClientID { get; set; }
        /// <summary>
        /// VehicleID is the only non-nullable field here. Every other value may be null.
        /// </summary>
        public long VehicleID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        /// <summary>
        /// An int? here, while TaskRunVehicleDO and WIReportDO keep VehYear as text.
        /// </summary>
        public Nullable<int> VehYear { get; set; }
        public string Description { get; set; }
        public string Model { get; set; }
        /// <summary>
        /// Readings are int?, so arithmetic on them is lifted: 1200 minus a null reading gives
        /// null, not 1200.
        /// </summary>
        public Nullable<int> CurrentOdometer { get; set; }
        public Nullable<int> EventLogID { get; set; }
        public Nullable<int> OriginalOdometerReading { get; set; }
        public Nullable<int> OdometerReading { get; set; }
        public Nullable<int> PreviousOdometer { get; set; }
        public Nullable<int> Odometer { get; set; }
        public Nullable<System.DateTime> ChangeDate { get; set; }
        public Nullable<int> CalcReading { get; set; }
        public Nullable<int> Miles { get; set; }
    }
}
