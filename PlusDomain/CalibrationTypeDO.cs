/*
 * Serializable fields of CalibrationType.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class CalibrationTypeDO
    {
        /// <summary>
        /// Byte range is 0 to 255, and an unchecked (byte)256 gives 0.
        /// </summary>
        public byte CalibrationTypeID { get; set; }
        public string Description { get; set; }
        public int LanguageID { get; set; }
    }
}
