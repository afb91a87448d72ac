/*
 * Extends NMExceptionDO with five collections: NMClients, NMDevices, NMEvents, NMServices and
 * NMVehicles.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class NMException : NMExceptionDO
    {
        /// <summary>
        /// Each list starts empty so callers can Add at once. A setter can still replace any list
        /// with null.
        /// </summary>
        public NMException()
        {
            this.NMClients = new List<NMClient>();
            this.NMDevices = new List<NMDevice>();
            this.NMEvents = new List<NMEvent>();
            this.NMServices = new List<NMService>();
            this.NMVehicles = new List<NMVehicle>();
        }
    
        public virtual ICollection<NMClient> NMClients { get; set; }
        public virtual ICollection<NMDevice> NMDevices { get; set; }
        public virtual ICollection<NMEvent> NMEvents { get; set; }
        public virtual ICollection<NMService> NMServices { get; set; }
        public virtual ICollection<NMVehicle> NMVehicles { get; set; }
    }
}
