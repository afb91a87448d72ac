using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// A folder the back end asks the client to zip and upload; the date range, when given,
    /// limits the files to those last written inside it.
    /// </summary>
    [Serializable]
    public class cFileUploadDR
    {
        public int FileUploadID { get; set; }
        public string Directory { get; set; }
        public string FileMask { get; set; }
        public bool IncludeSubDirectories { get; set; }
        public DateTime? StartDateRange { get; set; }
        public DateTime? EndDateRange { get; set; }

        /// <summary>One zip name per request, so a zip already made is found again by its name.</summary>
        public string GetZipName()
        {
            return "FileUpload_" + FileUploadID + ".zip";
        }
    }
}
