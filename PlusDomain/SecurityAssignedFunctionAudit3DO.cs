/*
 * Holds an audit row for a security function assignment: the security and web user IDs, a type
 * string, optional add and modify stamps, and the audit time with the system user and PC name. The
 * entity adds nothing.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class SecurityAssignedFunctionAudit2DO
    {
        #region Public Properties
        public int SecurityAssignedFunctionAuditID { get; set; }
        public int SecurityID { get; set; }
        /// <summary>
        /// Type is a free string; this class does not limit its values.
        /// </summary>
        public string Type { get; set; }
        public int WebUserID { get; set; }
        public int? AddBy { get; set; }
        public DateTime? AddDt { get; set; }
        public int? ModBy { get; set; }
        public DateTime? ModDt { get; set; }
        public DateTime? AuditDt { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
        #endregion
    }

    public partial class SecurityAssignedFunctionAudit2 : SecurityAssignedFunctionAudit2DO
    {
    }
}
