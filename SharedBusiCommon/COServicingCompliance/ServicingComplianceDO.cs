/*
 * Plain data holders for Colorado servicing compliance, with no logic of their own. The Plus2
 * client's GetColoradoServicingCompliance returns a ServicingComplianceDO and
 * SaveColoradoServicingCompliance sends one back. GetColoradoClientVehicleDetails returns
 * ClientVehicleDetails. The three result classes narrow step by step: CheckInResult drops
 * AccountId, and RemovalResult also drops EstimatedRemovalDate.
 */
using System;

namespace SharedBusiCommon.COServicingCompliance
{
    /// <summary>The Colorado compliance account of one vehicle, as the Plus2 service stores it.</summary>
    public class ServicingComplianceDO
    {
        public string AccountId { get; set; }
        public DateTime AddDate { get; set; }
        public long VehicleId { get; set; }
        public bool IsInstalled { get; set; }
        /// <summary>
        /// Nullable, unlike AddDate, so an account can be held with no check-in date set.
        /// </summary>
        public DateTime? LastCheckInDate { get; set; }
    }

    /// <summary>The driver, vehicle and service-centre data the compliance calls send to the state.</summary>
    public class ClientVehicleDetails
    {
        public DateTime DriverDateOfBirth { get; set; }
        public string DriversLicenseNumber { get; set; }
        public string LocationId { get; set; }
        public string LocationName { get; set; }
        public string LicensePlateNumber { get; set; }
        public string LicensePlateState { get; set; }
        public DateTime EndOfLeaseDate { get; set; }
        public bool FinancialAssistApply { get; set; }
        /// <summary>
        /// This is a string here but a long in ServicingComplianceDO, so copying a vehicle id
        /// between the two classes needs a conversion.
        /// </summary>
        public string VehicleId { get; set; }
        public string VehicleMake { get; set; }
        /// <summary>
        /// Held as a short, so any year must fit in -32768 to 32767.
        /// </summary>
        public short VehicleYear { get; set; }
    }

    /// <summary>What an accepted install gives back: the state's account, dates, assistance and letters.</summary>
    public class InstallResult
    {
        public string AccountId { get; set; }
        public DateTime EstimatedRemovalDate { get; set; }
        public decimal FinancialAssistanceAmount { get; set; }
        /// <summary>
        /// The letters are raw byte arrays; this class neither encodes nor checks them.
        /// </summary>
        public byte[] FinancialLetterPDF { get; set; }
        public byte[] LetterPDF { get; set; }
        public string Message { get; set; }
    }

    /// <summary>
    /// The same as InstallResult without AccountId.
    /// </summary>
    public class CheckInResult
    {
        public DateTime EstimatedRemovalDate { get; set; }
        public decimal FinancialAssistanceAmount { get; set; }
        public byte[] FinancialLetterPDF { get; set; }
        public byte[] LetterPDF { get; set; }
        public string Message { get; set; }
    }

    /// <summary>
    /// The same as CheckInResult without EstimatedRemovalDate.
    /// </summary>
    public class RemovalResult
    {
        public decimal FinancialAssistanceAmount { get; set; }
        public byte[] FinancialLetterPDF { get; set; }
        public byte[] LetterPDF { get; set; }
        public string Message { get; set; }
    }
}
