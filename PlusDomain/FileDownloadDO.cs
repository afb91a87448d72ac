/*
 * Serializable fields of FileDownload.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;

    [Serializable]
    public partial class FileDownloadDO
    {
        public int FileDownloadID { get; set; }
        public int FileId { get; set; }
        public int FileDownloadAreaId { get; set; }
        public int FileDownloadAreaValue { get; set; }
        /// <summary>
        /// Spelled as lower-case isActive. C# names are case-sensitive, so string lookups must
        /// match this spelling exactly.
        /// </summary>
        public bool isActive { get; set; }
        public System.DateTime AddDt { get; set; }
    }
}
