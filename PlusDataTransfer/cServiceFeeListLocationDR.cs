using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cServiceFeeListLocationDR
    {
        public cServiceFeeListLocationDR() { }

        /// <summary>A service billed with the fees of service iServiceID2 (a service is mapped to itself where the location lists none).</summary>
        public cServiceFeeListLocationDR(int iServiceID, int iServiceID2, bool bQuantityLinked)
        {
            ServiceID = iServiceID;
            ServiceID2 = iServiceID2;
            QuantityLinked = bQuantityLinked;
        }

        public int ServiceID { get; set; }
        public int ServiceID2 { get; set; }
        public int ServiceFeeID { get; set; }
        public bool QuantityLinked { get; set; }
        public int FeeID { get; set; }
    }
}
