/*
 * An enrollment code with its description, the region, location, fee group and partner IDs it
 * belongs to, an active flag and a decimal credit amount.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEnrollmentCode
    {
        public int EnrollmentCodeId { get; set; }
        public string EnrollmentCode { get; set; }
        public string Description { get; set; }
        public int RegionId { get; set; }
        public int LocationId { get; set; }
        public int FeeGroupId { get; set; }
        public int PartnerId { get; set; }
        public bool Active { get; set; }
        public decimal CreditAmount { get; set; }
    }
}
