namespace PlusDomain.Manu
{
	public partial class UnitXREF: UnitXREFDO
	{
	}
}
