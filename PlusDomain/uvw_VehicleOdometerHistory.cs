namespace PlusDomain
{
    public partial class uvw_VehicleOdometerHistory : uvw_VehicleOdometerHistoryDO
    {
    }
}
