/*
 * Holds a file-selection setting tied to one terminal. It stores a directory, whether to include
 * subdirectories, a file mask, an optional date range, a name tag and an optional completion date.
 * FileUpload adds the adding WebUser and the Terminal as references.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// FileUpload Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class FileUploadDO
    {
        public int FileUploadID { get; set; }
        public int TerminalID { get; set; }
        public string Directory { get; set; }
        public bool IncludeSubDirectories { get; set; }
        public string FileMask { get; set; }
        public Nullable<System.DateTime> StartDateRange { get; set; }
        public Nullable<System.DateTime> EndDateRange { get; set; }
        public string FileNameTag { get; set; }
        public Nullable<System.DateTime> CompletedDate { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
    }

    /// <summary>
    /// FileUpload Domain Object, used for data entry.
    /// </summary>
    public class FileUpload : FileUploadDO
    {
        public virtual WebUser WebUser { get; set; }
        public virtual Terminal Terminal { get; set; }
    }
}
