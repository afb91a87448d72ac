/*
 * Adds Calibrations and Language references to CalibrationTypeDO. The constructor starts
 * Calibrations as an empty list, so callers can Add at once.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class CalibrationType : CalibrationTypeDO
    {
        public CalibrationType()
        {
            this.Calibrations = new List<Calibration>();
        }
    
        public virtual ICollection<Calibration> Calibrations { get; set; }
        public virtual Language Language { get; set; }
    }
}
