using System;
using System.Linq;
using System.Text.RegularExpressions;

namespace PlusCommon
{
    /// <summary>Text helpers for showing and cleaning values.</summary>
    public class cFormatter
    {
        /// <summary>True when the text is a number as the current culture writes one, e.g. "12", "37.53", "-5".</summary>
        public static bool IsNumeric(string sValue)
        {
            return decimal.TryParse(sValue, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.CurrentCulture, out _);
        }

        /// <summary>The digits of the text (and its decimal points when bKeepDecimalPoint), e.g. "(555) 123-4567" gives "5551234567".</summary>
        public static string GetNumericOnly(string sValue, bool bKeepDecimalPoint)
        {
            return new string((sValue ?? "").Where(c => (c >= '0' && c <= '9') || (bKeepDecimalPoint && c == '.')).ToArray());
        }

        /// <summary>The letters and digits of the text, e.g. "A-123 45" gives "A12345".</summary>
        public static string GetAlphaNumericOnly(string sValue)
        {
            return new string((sValue ?? "").Where(char.IsLetterOrDigit).ToArray());
        }

        /// <summary>The amount rounded to cents, halves away from zero.</summary>
        public static decimal RoundCurrency(decimal nAmount)
        {
            return Math.Round(nAmount, 2, MidpointRounding.AwayFromZero);
        }

        public static DateTime GetSystemDate()
        {
            return DateTime.Now;
        }

        /// <summary>
        /// The value as text between sPrefix and sSuffix; a null value gives "". Dates show without the
        /// time unless bShowTime.
        /// </summary>
        public static string DisplayValue(object oValue, string sPrefix, string sSuffix, bool bShowTime)
        {
            if (cNull.IsNullVal(oValue)) return "";
            string sText;
            if (oValue is DateTime dt)
                sText = bShowTime ? dt.ToString() : dt.ToShortDateString();
            else
                sText = cNull.ToSysString(oValue);
            return sPrefix + sText + sSuffix;
        }

        /// <summary>"" for a value that shows as SQL's null text ("Null"), else the text itself.</summary>
        public static string StripNullable(string sValue)
        {
            return sValue == null || sValue == "Null" ? "" : sValue;
        }

        /// <summary>Replaces every field left in the text, written sDelimiter + name + sDelimiter, by sReplacement (null: "").</summary>
        public static string ReplaceFieldsDead(string sText, string sDelimiter, string sReplacement)
        {
            if (string.IsNullOrEmpty(sText)) return sText;
            string sDelim = Regex.Escape(sDelimiter);
            return Regex.Replace(sText, sDelim + ".*?" + sDelim, (sReplacement ?? "").Replace("$", "$$"));
        }
    }

    /// <summary>Yes/no values as text.</summary>
    public static class cYesNoString
    {
        public const string YES_Boolean = "True";
        public const string No_Boolean = "False";
    }
}
