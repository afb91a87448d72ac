/*
 * Holds one parsed response record and builds it from a single delimited text line. ArisResponseDO
 * carries the flat values, and ArisResponse adds the parsing. SetResultParse decodes the line with
 * cCSV.Decode, copies fourteen positional fields, converts the date columns through GetDateParse
 * and sets Success. ArisString and GetProgramTypeID read what SetResultParse stored, so it must
 * run first for them to return anything but null or the supplied default.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using PlusCommon;

namespace PlusDomain
{
    /// <summary>
    /// ArisResponse Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ArisResponseDO
    {
        public int ResponseID { get; set; }
        public int? RequestID { get; set; }
        public bool? Success { get; set; }
        public string DLNum { get; set; }
        public string FullName { get; set; }
        public string SubCategory { get; set; }
        public string RemedialCode { get; set; }
        public DateTime? ExpiryDT { get; set; }
        public string LicenseStatus { get; set; }
        public string Reference { get; set; }
        public DateTime? ConvictionDT { get; set; }
        public DateTime? EarlyReinstateDT { get; set; }
        public DateTime? EopDT { get; set; }
        public DateTime? InstallByDT { get; set; }
        public DateTime? SearchDT { get; set; }
        public string ErrorCode { get; set; }
        public string ErrorMsg { get; set; }
    }

    /// <summary>
    /// ArisResponse Domain Object, used for data entry.
    /// </summary>
    public class ArisResponse : ArisResponseDO
    {
        static string GetUnQuote(string s)
        {
            return s;
        }
        /// <summary>
        /// Accepts only the exact eight-digit year, month, day form under the invariant culture. A
        /// blank, null or differently shaped value returns null instead of throwing, so a missing
        /// date column leaves its property empty.
        /// </summary>
        static DateTime? GetDateParse(string s)
        {
            DateTime dt;
            if (DateTime.TryParseExact(GetUnQuote(s), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out dt))
            {
                return dt;
            }
            return null;
        }

        /// <summary>
        /// Keeps the response text with each doubled quote pair collapsed to one quote. Only
        /// SetResultParse sets it, and ArisString exposes it.
        /// </summary>
        string _ArisString;

        public bool SetResultParse(string result)
        {
            // Fields are read by position 0 through 13, so the decoded list needs at least
            // fourteen entries. A shorter list makes the indexer throw ArgumentOutOfRangeException
            // partway through, after the earlier properties are already assigned.
            List<string> list = cCSV.Decode(result);
            this._ArisString = result.Replace("\"\"", "\"");
            this.DLNum = GetUnQuote(list[0]);
            this.FullName = GetUnQuote(list[1]);
            this.SubCategory = GetUnQuote(list[2]);
            this.RemedialCode = GetUnQuote(list[3]);
            this.ExpiryDT = GetDateParse(list[4]);
            this.LicenseStatus = GetUnQuote(list[5]);
            this.Reference = GetUnQuote(list[6]);
            this.ConvictionDT = GetDateParse(list[7]);
            this.EarlyReinstateDT = GetDateParse(list[8]);
            this.EopDT = GetDateParse(list[9]);
            this.InstallByDT = GetDateParse(list[10]);
            this.SearchDT = GetDateParse(list[11]);
            this.ErrorCode = GetUnQuote(list[12]);
            this.ErrorMsg = GetUnQuote(list[13]);

            // On error, both of these fields are empty.
            if (String.IsNullOrWhiteSpace(this.SubCategory) && cNull.IsNullVal(this.ConvictionDT))
            {
                this.Success = false;
                return false;
            }
            // Success is true when SubCategory has text or when ConvictionDT is not treated as
            // null by cNull.IsNullVal. Every field is filled in on both paths.
            this.Success = true;
            return true;
        }

        /// <summary>
        /// Matches SubCategory exactly and case-sensitively. "IP" gives ON_STREAM_A_IP, while "ip",
        /// a null or an unlisted code falls to default and returns eDefault.
        /// </summary>
        public ProgramTypeID GetProgramTypeID(ProgramTypeID eDefault)
        {
            switch (this.SubCategory)
            {
                case "I1":
                    return ProgramTypeID.ON_STREAM_C_I1;
                case "I3":
                    return ProgramTypeID.ON_STREAM_C_I3;
                case "IA":
                    return ProgramTypeID.ON_STREAM_C_IA;
                case "IP":
                    return ProgramTypeID.ON_STREAM_A_IP;
                case "IS":
                    return ProgramTypeID.ON_STREAM_B_IS;
                case "IL":
                    return ProgramTypeID.ON_STREAM_C_IL;
                default:
                    return eDefault;
            }
        }
        public string ArisString
        {
            get
            {
                return this._ArisString;
            }
        }

        public virtual ArisRequest ArisRequest { get; set; }
    }
}
