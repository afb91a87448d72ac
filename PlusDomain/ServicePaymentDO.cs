using System;

namespace PlusDomain
{
    /// <summary>
    /// ServicePayment Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ServicePaymentDO
    {
        public int ServicePaymentId { get; set; }
        public string Description { get; set; }
    }

    /// <summary>
    /// ServicePayment Domain Object, used for data entry.
    /// </summary>
    public partial class ServicePayment : ServicePaymentDO
    {
        public ServicePayment()
        {
            // Starts empty so callers can add cross-references without a null check.
            this.LocationServicePaymentXrefs = new System.Collections.Generic.List<LocationServicePaymentXref>();
        }

        /// <summary>
        /// Virtual so a proxy can load this collection on demand.
        /// </summary>
        public virtual System.Collections.Generic.ICollection<LocationServicePaymentXref> LocationServicePaymentXrefs { get; set; }
    }
}
