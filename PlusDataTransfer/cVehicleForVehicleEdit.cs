/*
 * Holds the fields of one vehicle for editing: its IDs, identification and title fields, owner
 * contact fields and the engine-run thresholds, as serializable settable properties that validate
 * nothing.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cVehicleForVehicleEdit
    {
        public long VehicleID { get; set; }
        public long ClientID { get; set; }
        public int LocationID { get; set; }
        public string VIN { get; set; }
        public string LicensePlate { get; set; }
        public string State { get; set; }
        public int VehicleMakeID { get; set; }
        public string Model { get; set; }
        public int VehYear { get; set; }
        public string Color { get; set; }
        public string TitleNum { get; set; }
        public string IssuingState { get; set; }
        public int Odometer { get; set; }
        public string Owner { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string Zip { get; set; }
        public int CountryID { get; set; }
        public string Phone { get; set; }
        public string Identifier { get; set; }
        /// <summary>
        /// EngineRun and MinTachFreq are ints, while the two volt fields are decimal, so a
        /// fractional value such as 13.2 is kept exactly; unset, all four read 0.
        /// </summary>
        public int EngineRun { get; set; }
        public int MinTachFreq { get; set; }
        public decimal VoltRunLevel { get; set; }
        public decimal VoltRunRise { get; set; }
    }
}
