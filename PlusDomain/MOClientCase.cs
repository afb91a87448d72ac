/*
 * Models a client case in two layers. The base carries the case number, indicator flags, a series
 * of eligibility and certification dates, audit stamps and approval state. The derived class
 * attaches the client, case status, violation reason and related errors.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
namespace PlusDomain
{
    [Serializable]
    public class MOClientCaseDO
    {
        public int MOClientCaseID { get; set; }
        public long ClientID { get; set; }
        public string CaseNum { get; set; }
        /// <summary>
        /// Indicator flags are nullable bools, so each has three states: true, false and unset.
        /// </summary>
        public Nullable<bool> EarlyRDPIndicator { get; set; }
        public Nullable<bool> SixMonthIndicator { get; set; }
        public Nullable<System.DateTime> StartDate { get; set; }
        public Nullable<System.DateTime> EligibleDate { get; set; }
        public Nullable<System.DateTime> CertificationAttempt { get; set; }
        public Nullable<System.DateTime> SecondEligibleDate { get; set; }
        public Nullable<System.DateTime> SecondCertAttempt { get; set; }
        public Nullable<System.DateTime> CertificationDate { get; set; }
        /// <summary>
        /// These stamps and Approved are non-nullable, so a new instance holds DateTime.MinValue, 0
        /// and false until they are set.
        /// </summary>
        public System.DateTime AddDT { get; set; }
        public int AddBy { get; set; }
        public System.DateTime ModDT { get; set; }
        public int ModBy { get; set; }
        public bool Approved { get; set; }
        public Nullable<System.DateTime> SentDT { get; set; }
        public Nullable<int> MOViolationReasonID { get; set; }
        public Nullable<System.DateTime> ManualFailDT { get; set; }
        public Nullable<int> CaseStatusID { get; set; }
        public string CertMessage { get; set; }
        public Nullable<DateTime> ExtendDate { get; set; }
    }
    public class MOClientCase: MOClientCaseDO
    {
        /// <summary>
        /// Only MOIIDErrors is created here; Client, MOCaseStatu and MOViolationReason stay null
        /// until assigned.
        /// </summary>
        public MOClientCase()
        {
            this.MOIIDErrors = new List<MOIIDError>();
        }
        public virtual Client Client { get; set; }
        public virtual MOCaseStatu MOCaseStatu { get; set; }
        public virtual MOViolationReason MOViolationReason { get; set; }
        public virtual ICollection<MOIIDError> MOIIDErrors { get; set; }    
    }

}
