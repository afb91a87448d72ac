/*
 * Flat record of one report parameter, mapping a report-side name to a stored-procedure
 * parameter's name, size, SQL type and direction.
 */
using System;

namespace PlusDomain.Manu
{
	[Serializable]
	public partial class ReportParamDO
	{
		public int ReportParamID { get; set; }
		public int? ReportID { get; set; }
		public string ParamName { get; set; }
		/// <summary>
		/// OrderID and ParamTypeID are bytes, limited to 0 through 255.
		/// </summary>
		public byte? OrderID { get; set; }
		public byte? ParamTypeID { get; set; }
		public string RptParamName { get; set; }
		public string ProcParamName { get; set; }
		public int? ProcParamSize { get; set; }
		public int? ProcParamSQLType { get; set; }
		public int? ProcParamDirection { get; set; }
	}
}
