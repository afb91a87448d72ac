/*
 * Serializable grid row for one device sent on DateSent: relay number, model, serial number and an
 * int Exception value.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNMDeviceGridData
    {
        public int NMDeviceID { get; set; }
        public DateTime DateSent { get; set; }
        public string RelayNumber { get; set; }
        public string Model { get; set; }
        public string SerialNumber { get; set; }
        public int Exception { get; set; }
    }
}
