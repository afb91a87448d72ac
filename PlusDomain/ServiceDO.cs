/*
 * Holds a billable service with its price, duration, quantity, ordering, language, visibility
 * flags and audit stamps. Service adds the Language reference, two WebUser references and nine
 * related collections, and its constructor starts all nine empty.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// Service Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ServiceDO
    {
        public int ServiceID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// Stored as a decimal, so the price is exact in base 10 and amounts such as 19.99 add up
        /// without binary rounding error.
        /// </summary>
        public decimal UnitPrice { get; set; }
        public string Reason { get; set; }
        public int Duration { get; set; }
        /// <summary>
        /// Qty and OrderNum are short, which limits them to -32,768 through 32,767.
        /// </summary>
        public short Qty { get; set; }
        public bool Schedulable { get; set; }
        public bool Taxable { get; set; }
        public short OrderNum { get; set; }
        public int LanguageID { get; set; }
        public bool Hide { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
        /// <summary>
        /// Unlike Hide, this flag is nullable, so a service may have no admin-only setting at all.
        /// Code that reads it must treat null separately from false.
        /// </summary>
        public Nullable<bool> AdminOnly { get; set; }
    }

    /// <summary>
    /// Service Domain Object, used for data entry.
    /// </summary>
    public class Service : ServiceDO
    {
        /// <summary>
        /// Every collection is created empty, so code can add related rows to a new Service without
        /// null checks. The two ServiceFeeXREF collections are separate lists of the same element
        /// type.
        /// </summary>
        public Service()
        {
            this.AdministrativeFees = new System.Collections.Generic.List<AdministrativeFee>();
            this.EventLogServiceXREFs = new System.Collections.Generic.List<EventLogServiceXREF>();
            this.Fees = new System.Collections.Generic.List<Fee>();
            this.InvoicePrompts = new System.Collections.Generic.List<InvoicePrompt>();
            this.QSServices = new System.Collections.Generic.List<QSService>();
            this.ReportXREFs = new System.Collections.Generic.List<ReportXREF>();
            this.ServiceFeeXREFs = new System.Collections.Generic.List<ServiceFeeXREF>();
            this.ServiceFeeXREFs1 = new System.Collections.Generic.List<ServiceFeeXREF>();
            this.ServiceLanguages = new System.Collections.Generic.List<ServiceLanguage>();
        }

        public virtual System.Collections.Generic.ICollection<AdministrativeFee> AdministrativeFees { get; set; }
        public virtual System.Collections.Generic.ICollection<EventLogServiceXREF> EventLogServiceXREFs { get; set; }
        public virtual System.Collections.Generic.ICollection<Fee> Fees { get; set; }
        public virtual System.Collections.Generic.ICollection<InvoicePrompt> InvoicePrompts { get; set; }
        public virtual Language Language { get; set; }
        public virtual System.Collections.Generic.ICollection<QSService> QSServices { get; set; }
        public virtual System.Collections.Generic.ICollection<ReportXREF> ReportXREFs { get; set; }
        public virtual WebUser WebUser { get; set; }
        public virtual WebUser WebUser1 { get; set; }
        public virtual System.Collections.Generic.ICollection<ServiceFeeXREF> ServiceFeeXREFs { get; set; }
        public virtual System.Collections.Generic.ICollection<ServiceFeeXREF> ServiceFeeXREFs1 { get; set; }
        public virtual System.Collections.Generic.ICollection<ServiceLanguage> ServiceLanguages { get; set; }

    }
}
