/*
 * A file name with a source path and a destination path.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cFileDownloadDR
    {
        public string FileName { get; set; }
        public string SourcePath { get; set; }
        public string DestinationPath { get; set; }
    }
}
