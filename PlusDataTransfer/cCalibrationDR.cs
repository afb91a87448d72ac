/*
 * A serializable record of one calibration run: unit serial, vehicle, location, calibration type
 * and solution, time, Base, Rise and Result readings, temperature, GainFC and a pass flag.
 */
using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// With [Serializable], the runtime formatters store each auto-property's backing field, so
    /// renaming or retyping a property changes what serialized data holds.
    /// </summary>
    [Serializable]
    public class cCalibrationDR
    {
        public string Serial { get; set; }
        public long VehicleID { get; set; }
        public int LocationID { get; set; }
        public int CalibrationTypeID { get; set; }
        public int SolutionID { get; set; }
        public DateTime CalibrationDT { get; set; }
        public int Base { get; set; }
        public int Rise { get; set; }
        public int Result { get; set; }
        public int SolutionValue { get; set; }
        public double Temperature { get; set; }
        public double GainFC { get; set; }
        public bool IsPass { get; set; }
    }
}
