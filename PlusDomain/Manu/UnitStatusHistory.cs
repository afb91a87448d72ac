namespace PlusDomain.Manu
{
	public partial class UnitStatusHistory: UnitStatusHistoryDO
	{
	}
}
