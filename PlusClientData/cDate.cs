using System;
using System.Globalization;

namespace PlusClientData {
    /// <summary>Dates as text for the web service.</summary>
    public static class cDate {
        /// <summary>The date and time as yyyy-MM-ddTHH:mm:ss, the same in every culture.</summary>
        public static string DateToString(DateTime dt) {
            return dt.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
        }
    }
}
