/*
 * Flat audit row pairing a SecurityID with a WebUserID under a Type string, with nullable audit,
 * add and modify stamps.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class SecurityAssignedFunctionAuditDO
	{
		public int SecurityAssignedFunctionAuditID { get; set; }
		public int? AuditBy { get; set; }
		public DateTime? AuditDt { get; set; }
		public int SecurityID { get; set; }
		public string Type { get; set; }
		public int WebUserID { get; set; }
		public int? AddBy { get; set; }
		public DateTime? AddDt { get; set; }
		public int? ModBy { get; set; }
		public DateTime? ModDt { get; set; }
	}
}
