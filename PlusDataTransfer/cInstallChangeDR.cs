/*
 * One install change: its action, client, vehicle and swap-to vehicle, serial, location, web user,
 * and dates.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInstallChangeDR
    {
        public eInstallChangeType Action { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public long SwapToVehicleID { get; set; }
        public string Serial { get; set; }
        public int LocationID { get; set; }
        public int WebUserID { get; set; }
        public DateTime dtChangeDate { get; set; }
        /// <summary>
        /// A DateTimeOffset, so unlike dtChangeDate it carries its UTC offset with it.
        /// </summary>
        public DateTimeOffset dtNextServiceDate { get; set; }
    }
}
