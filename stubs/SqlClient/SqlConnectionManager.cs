// Stand-in for the maker's RenleTro.Data.SqlConnectionManager helpers (no registry serves them):
// building SqlParameters from values and reading typed values out of reader columns.
using System;
using System.Data.SqlClient;

namespace RenleTro.Data
{
    public static class SqlConnectionManager
    {
        // Strings: cut to Size when sent; Nothing or empty becomes NULL when AllowNull, else "".
        public static SqlParameter AsSqlParameter(string name, string value, int size, bool allowNull)
        {
            object v = string.IsNullOrEmpty(value) ? (allowNull ? (object)DBNull.Value : "") : value;
            return new SqlParameter(name, v) { Size = size, IsNullable = allowNull };
        }

        // Dates: an unset date (Nothing, 1/1/0001) becomes NULL when AllowNull.
        public static SqlParameter AsSqlParameter(string name, DateTime value, bool allowNull)
        {
            object v = (allowNull && value == DateTime.MinValue) ? (object)DBNull.Value : value;
            return new SqlParameter(name, v) { IsNullable = allowNull };
        }

        public static SqlParameter AsSqlParameter(string name, int value) { return new SqlParameter(name, value); }

        public static SqlParameter AsSqlParameter(string name, short value) { return new SqlParameter(name, value); }

        public static SqlParameter AsSqlParameter(string name, bool value) { return new SqlParameter(name, value); }

        public static SqlParameter AsSqlParameter(string name, double value) { return new SqlParameter(name, value); }

        static bool IsNull(object value) { return value == null || value is DBNull; }

        public static string GetStringValue(object value, string defaultValue, bool trim)
        {
            if (IsNull(value)) return defaultValue;
            string s = Convert.ToString(value);
            return trim ? s.Trim() : s;
        }

        public static DateTime GetDateValue(object value, DateTime defaultValue)
        {
            return IsNull(value) ? defaultValue : Convert.ToDateTime(value);
        }

        public static int GetIntegerValue(object value, int defaultValue)
        {
            return IsNull(value) ? defaultValue : Convert.ToInt32(value);
        }

        public static bool GetBooleanValue(object value, bool defaultValue)
        {
            return IsNull(value) ? defaultValue : Convert.ToBoolean(value);
        }

        public static double GetDoubleValue(object value, double defaultValue)
        {
            return IsNull(value) ? defaultValue : Convert.ToDouble(value);
        }
    }
}
