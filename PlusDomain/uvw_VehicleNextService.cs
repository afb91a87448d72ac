/*
 * Adds Client and Vehicle references to the uvw_VehicleNextServiceDO fields.
 */
namespace PlusDomain
{
    public partial class uvw_VehicleNextService : uvw_VehicleNextServiceDO
    {
        public virtual Client Client { get; set; }
        public virtual Vehicle Vehicle { get; set; }
    }
}
