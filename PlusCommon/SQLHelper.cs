using System;
using Npgsql;

namespace PlusCommon
{
    public static class SQLHelper
    {
        /// <summary>The first date of the smalldatetime range, also used as the "no date" value.</summary>
        public static readonly DateTime SqlSmallDateTimeMin = new DateTime(1900, 1, 1);
        public static readonly DateTime SqlSmallDateTimeMax = new DateTime(2079, 6, 6, 23, 59, 0);

        /// <summary>The date moved into the smalldatetime range; null gives SqlSmallDateTimeMin.</summary>
        public static DateTime ToValidSqlSmallDateTime(DateTime? dtValue)
        {
            if (dtValue == null || dtValue.Value < SqlSmallDateTimeMin) return SqlSmallDateTimeMin;
            if (dtValue.Value > SqlSmallDateTimeMax) return SqlSmallDateTimeMax;
            return dtValue.Value;
        }

        /// <summary>As ToValidSqlSmallDateTime, but null stays null.</summary>
        public static DateTime? ToValidSqlSmallDateTimeN(DateTime? dtValue)
        {
            if (dtValue == null) return null;
            return ToValidSqlSmallDateTime(dtValue);
        }

        /// <summary>An open connection to the database the connection string names.</summary>
        public static NpgsqlConnection GetConnectionFrom(string sConnectionString)
        {
            NpgsqlConnection oConn = new NpgsqlConnection(sConnectionString);
            oConn.Open();
            return oConn;
        }
    }
}
