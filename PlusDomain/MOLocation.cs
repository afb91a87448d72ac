namespace PlusDomain
{
	public partial class MOLocation: MOLocationDO
	{
	}
}
