/*
 * Serializable log entry of one processing attempt, keyed by file and manifest item name.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cProcessingLog
    {
        public int ProcessingLogID { get; set; }
        /// <summary>
        /// Most fields are nullable, so an entry can be written while vehicle, event log or result
        /// are unknown.
        /// </summary>
        public long? VehicleID { get; set; }
        public string FileName { get; set; }
        public string ManifestItemName { get; set; }
        public int? JurisdictionID { get; set; }
        public DateTime? ProcessingDate { get; set; }
        public int? EventLogID { get; set; }
        public string ErrorMessage { get; set; }
        public int? ProcessingTypeID { get; set; }
        public int? ProcessingResultID { get; set; }
        public string SerialNumber { get; set; }
    }
}
