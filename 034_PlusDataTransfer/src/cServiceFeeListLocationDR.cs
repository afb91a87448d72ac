using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cServiceFeeListLocationDR
    {
        public int ServiceID { get; set; }
        public int ServiceID2 { get; set; }
        public int ServiceFeeID { get; set; }
        public bool QuantityLinked { get; set; }
        public int FeeID { get; set; }
    }
}
