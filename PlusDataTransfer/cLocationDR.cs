/*
 * A location's settings: names, address, phones, fax and registration number, reporting agency and
 * default fee group, time zone adjustment with daylight saving, monitor interval and unit, service
 * and calibration day counts, tolerance and solution value, elevation, dry gas and relay settings,
 * charge-back days, and payment and mail flags.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cLocationDR
    {
        public int LocationID { get; set; }
        public string Name { get; set; }
        public string DisplayName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string Phone1 { get; set; }
        public string Phone2 { get; set; }
        public string Fax { get; set; }
        public string RegistrationNum { get; set; }
        public int ReportingAgencyID { get; set; }
        public int DefaultFeeGroupID { get; set; }
        public int TimeZoneAdjust { get; set; }
        /// <summary>
        /// TimeZoneAdjust and TimeZoneAdjustMinutes are two separate ints;
        /// cLocationLocalRepositoryDR carries the same pair.
        /// </summary>
        public int TimeZoneAdjustMinutes { get; set; }
        public bool DaylightSavingsTime { get; set; }
        public int MonitorInterval { get; set; }
        /// <summary>
        /// MonitorUnit is text, paired with the int MonitorInterval above.
        /// </summary>
        public string MonitorUnit { get; set; }
        public int MinServiceDays { get; set; }
        public int EarlyServiceDays { get; set; }
        public int CalibrationDays { get; set; }
        /// <summary>
        /// Nullable, so a location may have no tolerance, which differs from a tolerance of 0.
        /// </summary>
        public decimal? CalTolerance { get; set; }
        public bool CalibrateDuringViolationReset { get; set; }
        public int SolutionValue { get; set; }
        public int Elevation { get; set; }
        public bool DryGas { get; set; }
        public int DryGasBlowTime { get; set; }
        public int DryGasPurgeTime { get; set; }
        public bool DualStability { get; set; }
        public bool HornRelayForce { get; set; }
        public bool LightRelayForce { get; set; }
        public bool StarterRelayForce { get; set; }
        public int ChargeBackDays { get; set; }
        public bool DisallowServicePayments { get; set; }
        public bool Mail { get; set; }
    }
}
