using System;

namespace PlusReportCommon
{
    /// <summary>Helpers for filling report templates.</summary>
    public static class cReportHelper
    {
        /// <summary>Fills the "||Date||" placeholders with the date (today when null), in short date form.</summary>
        public static string ReplaceFieldsDate(string sText, DateTime? dDate)
        {
            return sText.Replace("||Date||", (dDate ?? DateTime.Today).ToShortDateString());
        }
    }
}
