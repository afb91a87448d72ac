namespace PlusDomain
{
	public partial class uvw_VehicleClient: uvw_VehicleClientDO
	{
	}
}
