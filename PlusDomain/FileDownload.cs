/*
 * Extends FileDownloadDO with FileDef and FileDownloadArea references and a FileDownloadHistories
 * collection, which the constructor starts empty.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class FileDownload : FileDownloadDO
    {
        public FileDownload()
        {
            this.FileDownloadHistories = new List<FileDownloadHistory>();
        }

        public virtual FileDef FileDef { get; set; }
        public virtual FileDownloadArea FileDownloadArea { get; set; }
        public virtual ICollection<FileDownloadHistory> FileDownloadHistories { get; set; }
    }
}
