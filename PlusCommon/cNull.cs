/*
 * Turns database values into program values and back. Every public member but isNullValStr first
 * passes the value through Plain, which unwraps SqlTypes values and gives null for null, DBNull, a
 * null SqlTypes value and a not-set date. The numeric and date converters then go through Convert,
 * which also treats blank text and failed conversions as null, and the ToSys forms put their
 * default in place of that null. For example, ToSysInt32(DBNull.Value, 5) and ToSysInt32("abc", 5)
 * both give 5.
 */
using System;
using System.Data.SqlTypes;
using System.Globalization;

namespace PlusCommon
{
    /// <summary>
    /// Converts values between the database and the program: null, DBNull, SqlTypes values (INullable)
    /// and plain values are all accepted. ToSys* give a plain value (a default for null), ToN* keep
    /// null, ToDB gives DBNull for null. A date not set (MinValue, SqlSmallDateTimeMin) counts as null.
    /// </summary>
    public class cNull
    {
        /// <summary>null, DBNull, a null SqlTypes value, a date not set (MinValue, SqlSmallDateTimeMin) or the id -1.</summary>
        public static bool IsNullVal(object oValue)
        {
            object o = Plain(oValue);
            // -1 counts as null only as int, long or short; a decimal -1 or the text "-1" does
            // not.
            return o == null || (o is int i && i == -1) || (o is long l && l == -1) || (o is short n && n == -1);
        }

        public static bool isNullValStr(string sValue)
        {
            // Only blank text counts; unlike IsNullVal, "-1" is not null here.
            return string.IsNullOrWhiteSpace(sValue);
        }

        public static bool IsNumeric(object oValue)
        {
            object o = Plain(oValue);
            if (o == null) return false;
            // Text is tried with NumberStyles.Any in the current culture, so group separators, a
            // sign and the culture's currency symbol are allowed; a bool or a date gives false.
            if (o is string s) return double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out _);
            return o is byte || o is sbyte || o is short || o is ushort || o is int || o is uint || o is long
                || o is ulong || o is float || o is double || o is decimal;
        }

        public static object ToDB(object oValue)
        {
            // A not-set date also becomes DBNull, so DateTime.MinValue is written as NULL.
            return Plain(oValue) ?? DBNull.Value;
        }

        public static object ToN(object oValue)
        {
            return Plain(oValue);
        }

        public static string ToNString(object oValue)
        {
            return Plain(oValue)?.ToString();
        }

        public static string ToSysString(object oValue)
        {
            return Plain(oValue)?.ToString() ?? "";
        }

        public static int ToSysInt32(object oValue, int iDefault)
        {
            // A value that does not convert also gives the default: the text "12.5" fails and
            // gives iDefault, while the double 12.5 rounds to 12 and 13.5 to 14, since Convert
            // rounds halves to even.
            return ToNInt32(oValue) ?? iDefault;
        }

        public static int? ToNInt32(object oValue)
        {
            return (int?)Convert(oValue, o => System.Convert.ToInt32(o, CultureInfo.CurrentCulture));
        }

        public static long ToSysInt64(object oValue)
        {
            return ToNInt64(oValue) ?? 0;
        }

        public static long? ToNInt64(object oValue)
        {
            return (long?)Convert(oValue, o => System.Convert.ToInt64(o, CultureInfo.CurrentCulture));
        }

        public static short ToSysInt16(object oValue)
        {
            // Out of range gives 0: 40000 throws OverflowException inside Convert and ends as 0,
            // while -1 stays -1 because Plain keeps it.
            return (short?)Convert(oValue, o => System.Convert.ToInt16(o, CultureInfo.CurrentCulture)) ?? 0;
        }

        public static byte ToSysByte(object oValue)
        {
            // A byte has no negatives, so -1 and 256 both end as 0.
            return (byte?)Convert(oValue, o => System.Convert.ToByte(o, CultureInfo.CurrentCulture)) ?? 0;
        }

        public static decimal ToSysDecimal(object oValue)
        {
            return (decimal?)Convert(oValue, o => System.Convert.ToDecimal(o, CultureInfo.CurrentCulture)) ?? 0m;
        }

        public static decimal ToSysMoney(object oValue)
        {
            return ToSysDecimal(oValue);
        }

        public static double ToSysDouble(object oValue)
        {
            return (double?)Convert(oValue, o => System.Convert.ToDouble(o, CultureInfo.CurrentCulture)) ?? 0d;
        }

        /// <summary>"True"/"False" as text, numbers (non-zero is true), or bool; anything else is false.</summary>
        public static bool ToSysBoolean(object oValue)
        {
            object o = Plain(oValue);
            if (o == null) return false;
            // Checked in this order: bool, then text as "True"/"False" (trimmed, any case), then
            // text as a number, then Convert.ToBoolean; "yes" gives false, "2" true and "0.0"
            // false.
            if (o is bool b) return b;
            if (o is string s)
            {
                if (bool.TryParse(s.Trim(), out b)) return b;
                return double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out double d) && d != 0;
            }
            // A type Convert.ToBoolean cannot take, such as a date, throws InvalidCastException
            // inside Convert and gives false.
            return (bool?)Convert(o, x => System.Convert.ToBoolean(x, CultureInfo.CurrentCulture)) ?? false;
        }

        public static DateTime? ToNDateTime(object oValue)
        {
            return (DateTime?)Convert(oValue, o => System.Convert.ToDateTime(o, CultureInfo.CurrentCulture));
        }

        public static DateTime ToSysDateTime(object oValue)
        {
            // Null gives DateTime.MinValue, which Plain and ToDB in turn treat as not set.
            return ToNDateTime(oValue) ?? DateTime.MinValue;
        }

        /// <summary>A date within the SQL smalldatetime range; null gives SqlSmallDateTimeMin.</summary>
        public static DateTime ToSysSmallDateTime(object oValue)
        {
            return SQLHelper.ToValidSqlSmallDateTime(ToNDateTime(oValue));
        }

        /// <summary>The plain value, or null for every kind of null value.</summary>
        private static object Plain(object oValue)
        {
            if (oValue == null || oValue is DBNull) return null;
            if (oValue is INullable oNullable)
            {
                if (oNullable.IsNull) return null;
                // Runs only after IsNull is false, since reading Value of a null SqlTypes value
                // throws; e.g. a SqlInt32 of 7 becomes the int 7.
                oValue = oValue.GetType().GetProperty("Value").GetValue(oValue, null);
            }
            // Checked after unwrapping, so a SqlTypes date holding one of these values counts as
            // null too.
            if (oValue is DateTime dt && (dt == DateTime.MinValue || dt == SQLHelper.SqlSmallDateTimeMin)) return null;
            return oValue;
        }

        private static object Convert(object oValue, Func<object, object> fConvert)
        {
            object o = Plain(oValue);
            if (o == null) return null;
            // Blank text gives null before conversion, so "" or "  " yields the default instead of
            // a FormatException.
            if (o is string s && string.IsNullOrWhiteSpace(s)) return null;
            // Only format, cast and overflow failures become null; any other exception from the
            // conversion passes to the caller.
            try
            {
                return fConvert(o);
            }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
            {
                return null;
            }
        }
    }
}
