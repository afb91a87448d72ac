/*
 * Serializable flat row of client, vehicle and location details.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class uvw_SearchClientVehicleDO
    {
        /// <summary>
        /// ClientID is a non-nullable long but VehicleId is nullable, so a row always has a client
        /// id yet may lack a vehicle id.
        /// </summary>
        public long ClientID { get; set; }
        public Nullable<long> VehicleId { get; set; }
        /// <summary>
        /// Spelled locationId and VehicleId. C# names are case-sensitive, so string-based lookups
        /// must match each spelling exactly.
        /// </summary>
        public int locationId { get; set; }
        public string Description { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public string DisplayName { get; set; }
        public string LocationName { get; set; }
        public string HomeAddr1 { get; set; }
        public string DLNum { get; set; }
        /// <summary>
        /// Three separate phone strings, none of them marked as required.
        /// </summary>
        public string HomePhone { get; set; }
        public string WorkPhone { get; set; }
        public string CellPhone { get; set; }
        public string Program { get; set; }
        public Nullable<int> NameSuffixId { get; set; }
        public Nullable<int> FeeGroupId { get; set; }
        public Nullable<int> OptionSettingId { get; set; }
        public int JurisdictionId { get; set; }
        public string Serial { get; set; }
        public string VIN { get; set; }
        public Nullable<int> UnitID { get; set; }
        public int ClientStatusId { get; set; }
        /// <summary>
        /// EnrollDT is non-nullable and reads DateTime.MinValue until set, while DOB may be null.
        /// </summary>
        public System.DateTime EnrollDT { get; set; }
        public Nullable<System.DateTime> DOB { get; set; }
        public Nullable<int> ConvictionCountyId { get; set; }
        public Nullable<int> ConvictionStateId { get; set; }
    }
}
