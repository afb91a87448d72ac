/*
 * Serializable flat record of person, address, device and service details, with approval and hide
 * flags.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;

    [Serializable]
    public partial class MOReportDO
    {
        public int MOReportID { get; set; }
        public Nullable<int> EventlogID { get; set; }
        /// <summary>
        /// A nullable long, unlike the plain long ClientID in other types here, so assigning it to
        /// them needs .Value or a cast.
        /// </summary>
        public Nullable<long> ClientID { get; set; }
        public Nullable<System.DateTime> SentDT { get; set; }
        public string DLNum { get; set; }
        public string SSN { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string NameSuffix { get; set; }
        public string HomeAddr1 { get; set; }
        public string HomeAddr2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public Nullable<System.DateTime> DOB { get; set; }
        public string DeviceNumber { get; set; }
        public string Serial { get; set; }
        public Nullable<System.DateTime> InstallDate { get; set; }
        public string MonitorStatus { get; set; }
        /// <summary>
        /// ServiceDate and AddDT are non-nullable, so a new instance holds DateTime.MinValue until
        /// they are set. SentDT and InstallDate may be null.
        /// </summary>
        public System.DateTime ServiceDate { get; set; }
        public bool Approved { get; set; }
        public Nullable<int> Replaces { get; set; }
        public System.DateTime AddDT { get; set; }
        public bool Hide { get; set; }
        /// <summary>
        /// Camera and GPS have three states. Test them with == true to treat null as false.
        /// </summary>
        public Nullable<bool> Camera { get; set; }
        public Nullable<bool> GPS { get; set; }
    }
}
