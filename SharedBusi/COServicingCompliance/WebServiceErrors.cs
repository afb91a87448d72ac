/*
 * Turns service error code strings into described error entries using a fixed lookup table keyed
 * by code. WebServiceErrors walks the given codes in order and copies each one found in
 * WebServiceErrorFactory.Errors into ErrorCodes, skipping codes that are not in the table. Each
 * WebServiceError carries a description plus IsFatal and IsSuppressed flags, which the
 * two-argument constructor leaves false. The table is built once, when the factory class is first
 * used.
 */
using System.Collections.Generic;
using System.Linq;

namespace SharedBusi.COServicingCompliance
{
    public class WebServiceErrors
    {
        /// <summary>
        /// Starts empty, and an empty or fully unknown code list leaves it empty; repeated codes
        /// give repeated entries.
        /// </summary>
        public List<WebServiceError> ErrorCodes { get; private set; }

        public WebServiceErrors()
        {
            ErrorCodes = new List<WebServiceError>();
        }

        public WebServiceErrors(IEnumerable<string> errorCodes) : this()
        {
            // For example "08", "99", "08" yields two copies of the entry for "08", since "99" is
            // not in the table. Entries are struct copies, so changing one does not touch the
            // table.
            foreach (string code in errorCodes)
                if (WebServiceErrorFactory.Errors.ContainsKey(code))
                    ErrorCodes.Add(WebServiceErrorFactory.Errors[code]);
        }
    }

    public struct WebServiceError
    {
        public string Code;
        public string Description;
        /// <summary>
        /// IsFatal and IsSuppressed are separate flags, and no table entry sets both.
        /// </summary>
        public bool IsFatal;
        public bool IsSuppressed;

        public WebServiceError(string code, string desc)
        {
            Code = code;
            Description = desc;
            IsFatal = false;
            IsSuppressed = false;
        }

        public WebServiceError(string code, string desc, bool isFatal, bool isSuppressed)
        {
            Code = code;
            Description = desc;
            IsFatal = isFatal;
            IsSuppressed = isSuppressed;
        }
    }

    internal static class WebServiceErrorFactory
    {
        public static Dictionary<string, WebServiceError> Errors
        {
            get { return _errors; }
        }

        /// <summary>
        /// ToDictionary keys each entry by Code, so adding a second entry with an existing code
        /// makes the type initializer throw. Lookup is by exact string, so "8" does not match "08".
        /// </summary>
        static Dictionary<string, WebServiceError> _errors = new List<WebServiceError>()
        {
            new WebServiceError("01", "Driver does not exist"),
            new WebServiceError("02", "Driver does not have an Interlock Requirement"),
            new WebServiceError("03", "Vehicle already has an Interlock Device"),
            new WebServiceError("04", "Customer/DOB mismatch"),
            new WebServiceError("05", "Sub Vendor or Sub Vendor Id is blank"),
            new WebServiceError("06", "This Interlock and Vendor pair does not exist"),
            new WebServiceError("07", "This Interlock is either ceased, does not exist, or provided Date of Event is before Install date", true, false),
            new WebServiceError("08", "Account Id does not exist in system", false, true),
            new WebServiceError("09", "License Plate Id does not exist in system", false, true),
            new WebServiceError("10", "License Plate already exists in system", false, true),
            new WebServiceError("11", "Vendor agency code not found in tables - Invalid Vendor agency code or is blank", true, false),
            new WebServiceError("12", "Date of Birth is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("13", "Event date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("14", "Vehicle Id is blank", true, false),
            new WebServiceError("15", "Invalid license plate code", true, false),
            new WebServiceError("16", "Driver has already checked in with this vehicle for this reporting period", false, true),
            new WebServiceError("17", "Invalid removal reason"),
            new WebServiceError("18", "End Of Lease Date is not greater than or equal to the estimated removal date", true, false),
            new WebServiceError("19", "License Plate Number is either more than 8 characters, blank, or has invalid characters", true, false),
            new WebServiceError("20", "Check In Date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("21", "Removal Date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("22", "Circumvention date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("23", "Download date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("24", "Tampering date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("25", "Install date is invalid - because it's either blank or in the future", true, false),
            new WebServiceError("26", "Driver Object is Null"),
            new WebServiceError("27", "Sub Vendor Object is Null") }.ToDictionary(e => e.Code);
    }
}
