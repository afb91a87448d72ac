/*
 * Serializable flat record of service, vehicle, person and owner details, with approval, hide and
 * acceptance flags.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class WIReportDO
    {
        public int WIReportID { get; set; }
        public Nullable<System.DateTime> SentDT { get; set; }
        public Nullable<int> EventlogID { get; set; }
        public Nullable<System.DateTime> ServiceDT { get; set; }
        public string WIServiceType { get; set; }
        public string VehMake { get; set; }
        public string VehModel { get; set; }
        /// <summary>
        /// VehYear is text here, so it is not checked as a number. Copying it to or from the int?
        /// VehYear in uvw_VehicleOdometerHistoryDO needs a conversion.
        /// </summary>
        public string VehYear { get; set; }
        public string LicensePlate { get; set; }
        public string IssuingState { get; set; }
        public string VIN { get; set; }
        public string FirstName { get; set; }
        /// <summary>
        /// MidInitial and OwnerMidInitial are strings with no length limit set here.
        /// </summary>
        public string MidInitial { get; set; }
        public string LastName { get; set; }
        public string Sex { get; set; }
        public Nullable<System.DateTime> DOB { get; set; }
        public string Address { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string County { get; set; }
        public string DLNum { get; set; }
        /// <summary>
        /// The owner fields are separate from the name and address fields above, so each set is
        /// kept on its own.
        /// </summary>
        public string OwnerFirstName { get; set; }
        public string OwnerMidInitial { get; set; }
        public string OwnerLastName { get; set; }
        public string OwnerAddress { get; set; }
        public string OwnerCity { get; set; }
        public string OwnerState { get; set; }
        public string OwnerZip { get; set; }
        public bool Approved { get; set; }
        public Nullable<int> Replaces { get; set; }
        public Nullable<System.DateTime> AddDT { get; set; }
        public bool Hide { get; set; }
        /// <summary>
        /// Has three states, unlike Approved and Hide. Accepted == true is false when the value is
        /// null.
        /// </summary>
        public Nullable<bool> Accepted { get; set; }
    }
}
