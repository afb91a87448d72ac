namespace SerDeviceComm
{
    /// <summary>
    /// The limits and solution a calibration or stability test is run and judged against.
    /// Solution and AdjustedSolution are in g/210L (SolutionValue / 1000); Altitude in feet.
    /// </summary>
    public class cCalibrationProperties
    {
        public decimal Solution { get; set; }
        public decimal AdjustedSolution { get; set; }
        public decimal Tolerance { get; set; }
        public int Altitude { get; set; }
        public bool DryGasEnable { get; set; }
        public int DryGasBlowTime { get; set; }
        public int DryGasPurgeTime { get; set; }
        public int MinRise { get; set; }
        public int MaxRise { get; set; }
        public int MinBaseline { get; set; }
        public int MaxBaseline { get; set; }
        public int MinTemperature { get; set; }
        public int MaxTemperature { get; set; }
        public int TestInterval { get; set; }
        public bool VerboseCalibrationInfo { get; set; }
        public bool DualStability { get; set; }
    }
}
