/*
 * Holds a workstation's identity, location, processor, memory, operating system, public address,
 * access time and full-sync flag, with optional LastClientID and LastVehicleID and audit stamps.
 * Terminal adds references to its Location and two WebUser properties, plus collections of
 * download history and uploads.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// Terminal Data Object used for Data Update
    /// </summary>
    [Serializable]
    public class TerminalDO
    {
        public int TerminalID { get; set; }
        public string MACAddress { get; set; }
        public int PCID { get; set; }
        public int LocationID { get; set; }
        public string ComputerName { get; set; }
        public long? LastClientID { get; set; }
        public long? LastVehicleID { get; set; }
        public string ProcessorType { get; set; }
        public long MemoryAmnt { get; set; }
        public string OSFullName { get; set; }
        public string OSPlatform { get; set; }
        public string OSVersion { get; set; }
        public string PublicIP { get; set; }
        public DateTime ModDT { get; set; }
        public int ModBy { get; set; }
        public DateTime AddDT { get; set; }
        public int AddBy { get; set; }
        public DateTime? LastAccessDT { get; set; }
        /// <summary>
        /// Nullable, so a terminal can have no full-sync setting, and null is distinct from false.
        /// </summary>
        public bool? ForceFullSync { get; set; }
        /// <summary>
        /// This is a byte, so the browser version value is limited to 0 through 255.
        /// </summary>
        public byte WebBrowserVer { get; set; }
    } // End of Class TerminalDO

    /// <summary>
    /// Terminal Domain Object used for Data Entry
    /// </summary>
    public class Terminal : TerminalDO
    {
        /// <summary>
        /// Both collections start empty, so a new Terminal can take related rows without null
        /// checks.
        /// </summary>
        public Terminal()
        {
            this.FileDownloadHistories = new System.Collections.Generic.List<FileDownloadHistory>();
            this.FileUploads = new System.Collections.Generic.List<FileUpload>();
        }

        public virtual System.Collections.Generic.ICollection<FileDownloadHistory> FileDownloadHistories { get; set; }
        public virtual System.Collections.Generic.ICollection<FileUpload> FileUploads { get; set; }
        public virtual Location Location { get; set; }
        public virtual WebUser WebUser { get; set; }
        public virtual WebUser WebUser1 { get; set; }
    }
}
