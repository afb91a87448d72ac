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
        /// <summary>The unit type the revision is for (the client matches it with the device's unit type).</summary>
        public PlusDomain.UnitTypeID ANN { get; set; }
        public string Description { get; set; }
    }
}
