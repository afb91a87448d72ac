/*
 * Serializable grid row for one service record sent on DateSent, linking serial, service centre,
 * client, vehicle VIN and case number.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNMServiceGridData
    {
        public int NMServiceID { get; set; }
        public int EventLogID { get; set; }
        public DateTime DateSent { get; set; }
        public string SerialNum { get; set; }
        public string ServiceCenterID { get; set; }
        public int ServiceCode { get; set; }
        /// <summary>
        /// ServiceDate, NextServiceDate, PriorServiceDate and the installation and removal dates
        /// are all strings, unlike DateSent, so no parsing happens here.
        /// </summary>
        public string ServiceDate { get; set; }
        public string NextServiceDate { get; set; }
        public string PriorServiceDate { get; set; }
        public int FirstEventSequenceNumber { get; set; }
        public int LastEventSequenceNumber { get; set; }
        /// <summary>
        /// Calibrated is a string, not a bool.
        /// </summary>
        public string Calibrated { get; set; }
        public long ClientID { get; set; }
        public string VIN { get; set; }
        public string Odometer { get; set; }
        public string InstallationDate { get; set; }
        public string RemovalDate { get; set; }
        public string CaseNumber { get; set; }
        public int Exception { get; set; }
    }
}
