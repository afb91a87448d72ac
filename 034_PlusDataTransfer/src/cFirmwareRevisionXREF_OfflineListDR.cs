using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cFirmwareRevisionXREF_OfflineListDR
    {
        public int FirmwareRevisionID { get; set; }
        public int NewFirmwareRevisionID { get; set; }
        public string FileName { get; set; }
        public string FileUrl { get; set; }
        public bool ForceRecall { get; set; }
        public bool ForceUpdate { get; set; }
        public string ANN { get; set; }
        public string Description { get; set; }
    }
}
