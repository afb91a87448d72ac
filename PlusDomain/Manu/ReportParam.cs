/*
 * Adds navigable ParamType and Report objects to a report parameter's fields.
 */
namespace PlusDomain.Manu
{
	public partial class ReportParam: ReportParamDO
	{
		public virtual ParamType ParamType { get; set; }
		public virtual Report Report { get; set; }
	}
}
