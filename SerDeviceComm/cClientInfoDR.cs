namespace SerDeviceComm
{
    /// <summary>The client data a unit holds: who and which vehicle, the part serials it was mated with.</summary>
    public class cClientInfoDR
    {
        public long ClientID { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public string LastName { get; set; }
        public string Suffix { get; set; }
        public long VehicleID { get; set; }
        public int Odometer { get; set; }
        public int LocationID { get; set; }
        public int FirmwareRevisionID { get; set; }
        public string SerialNumberRelay { get; set; }
        public string SerialNumberCamera { get; set; }
    }
}
