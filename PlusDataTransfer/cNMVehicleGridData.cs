/*
 * Serializable grid row for one vehicle sent on DateSent: VIN, registration, plate, make, model,
 * colour, title, owner name and device numbers.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNMVehicleGridData
    {
        public int NMVehicleID { get; set; }
        public DateTime DateSent { get; set; }
        public string VIN { get; set; }
        /// <summary>
        /// RegistrationYear and ModelYear are strings, unlike the int VehYear in
        /// cOfflineSnapshotDR, so blank or padded values pass through unchanged.
        /// </summary>
        public string RegistrationYear { get; set; }
        public string LicensePlate { get; set; }
        public string Make { get; set; }
        public string Model { get; set; }
        public string ModelYear { get; set; }
        public string RegistrationState { get; set; }
        public string Color { get; set; }
        public string TitleNumber { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public string LastName { get; set; }
        public string RelayNum { get; set; }
        public string ModelNumber { get; set; }
        public string SerialNum { get; set; }
        public int Exception { get; set; }
    }
}
