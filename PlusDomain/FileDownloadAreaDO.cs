/*
 * Names an area that groups file downloads and records when it was added; the FileDownloadArea
 * entity holds the area's downloads.
 */
using PlusCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class FileDownloadAreaDO
    {
        #region Public Properties
        public int FileDownloadAreaId { get; set; }
        public string AreaName { get; set; }
        public DateTime AddDt { get; set; }
        #endregion
    }
    public partial class FileDownloadArea : FileDownloadAreaDO
    {
        /// <summary>
        /// The list starts empty, so a new area holds zero downloads rather than null.
        /// </summary>
        public FileDownloadArea() : base()
        {
            this.FileDownloads = new List<FileDownload>();
        }
        public virtual ICollection<FileDownload> FileDownloads { get; set; }
    }
}
