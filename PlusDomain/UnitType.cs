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
        /// <summary>The unit type of CLIC units (a client moved between bases has their software removed).</summary>
        public const int CLIC = (int)PlusDomain.UnitTypeID.CLIC;
    }
}
