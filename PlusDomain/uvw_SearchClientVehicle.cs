namespace PlusDomain
{
    public partial class uvw_SearchClientVehicle : uvw_SearchClientVehicleDO
    {
    }
}
