using System.Collections.Generic;
using System.Data.Common;
using System.Linq;
using Newtonsoft.Json;

namespace PlusCommon
{
    public static class ExtensionMethods
    {
        /// <summary>A new list with the same items, e.g. so two combo boxes can bind one list without sharing a position.</summary>
        public static List<T> ToListDupe<T>(this IEnumerable<T> oItems)
        {
            return oItems == null ? null : new List<T>(oItems);
        }

        /// <summary>The text cut to at most iMaxLen characters.</summary>
        public static string Truncate(this string sValue, int iMaxLen)
        {
            if (sValue == null || sValue.Length <= iMaxLen) return sValue;
            return sValue.Substring(0, iMaxLen);
        }

        /// <summary>The list as JSON, read back by FromJSONListX.</summary>
        public static string ToJSON<T>(this IEnumerable<T> oItems)
        {
            return JsonConvert.SerializeObject(oItems);
        }

        /// <summary>
        /// The column's value as the reader holds it, DBNull for NULL (the cNull converters take it);
        /// stands in for SqlDataReader.GetSqlValue on the other providers' readers.
        /// </summary>
        public static object GetSqlValue(this DbDataReader oReader, int iOrdinal)
        {
            return oReader.GetValue(iOrdinal);
        }

        /// <summary>The list a ToJSON text holds.</summary>
        public static List<T> FromJSONListX<T>(this string sJSON)
        {
            return JsonConvert.DeserializeObject<List<T>>(sJSON);
        }
    }
}
