/*
 * Serializable audit row for a group and function pair, with optional add, modify and audit stamps
 * plus the system user and PC name.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;

    [Serializable]
    public partial class SecurityGroupFunctionAudit2DO
    {
        public int SecurityGroupFunctionAuditID { get; set; }
        public int GroupID { get; set; }
        public int FunctionID { get; set; }
        /// <summary>
        /// These five stamp fields are nullable, so each may be absent.
        /// </summary>
        public Nullable<int> AddBy { get; set; }
        public Nullable<System.DateTime> AddDt { get; set; }
        public Nullable<int> ModBy { get; set; }
        public Nullable<System.DateTime> ModDt { get; set; }
        public Nullable<System.DateTime> AuditDt { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
    }
}
