using System;

namespace PlusDomain
{
    [Serializable]
    public class UnitTypeDO
    {
        public int UnitTypeID { get; set; }
        public bool IsSampleHead { get; set; }
    }

    public class UnitType : UnitTypeDO
    {
    }
}
