/*
 * Converts between .NET values and SqlParameter values using sentinels for database NULL. The
 * sentinels are -1 for short, int and long, null or empty for strings, DataConstants.NullDateTime
 * for dates and Guid.Empty for GUIDs. Each setter writes DBNull.Value for its sentinel, and the
 * matching getter turns DBNull.Value back into it, so NULL survives a round trip. Through these
 * setters, -1 and "" can never be stored as real values. The overloads taking a command or
 * collection create a new parameter with the given name and type, apply the same rule and add it.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace TelmeVan.Data.SqlClient
{
    public static class SqlParamHelper
    {
        public static void SetShort(this SqlParameter param, Int16 val)
        {
            param.IsNullable = true;
            // For example, SetShort(p, -1) sends NULL and SetShort(p, 0) sends 0. IsNullable is
            // set in both cases.
            if (val == -1) param.Value = DBNull.Value;
            else param.Value = val;
        }
        public static short GetShort(this object val)
        {
			if (val == DBNull.Value)
			{
				// DBNull reads back as -1. Convert.ToInt16 throws OverflowException outside
				// -32768..32767, and turns a plain null, as opposed to DBNull, into 0.
				return -1;
			}
			else
			{
				return Convert.ToInt16(val);
			}
        }

        public static void SetInt(this SqlParameter param, Int32 val)
        {
            param.IsNullable = true;
            if (val == -1) param.Value = DBNull.Value;
            else param.Value = val;
        }

        public static void SetInt(SqlCommand command, Int32 val, String paramName, SqlDbType type)
        {
            SqlParamHelper.SetInt(command.Parameters, val, paramName, type);
        }

        public static void SetInt(SqlParameterCollection parameters, Int32 val, String paramName, SqlDbType type)
        {
            SqlParameter param = new SqlParameter(paramName, type);
            SqlParamHelper.SetInt(param, val);
            parameters.Add(param);
        }

        public static int GetInt(this object val)
        {
			if (val == DBNull.Value)
			{
				return -1;
			}
			else
			{
				return Convert.ToInt32(val);
			}
        }

        /// <summary>
        /// Unlike the short and int setters, it returns the parameter so calls can be chained.
        /// </summary>
        public static SqlParameter SetLong(this SqlParameter param, Int64 val)
        {
            param.IsNullable = true;
            if (val == -1) param.Value = DBNull.Value;
            else param.Value = val;
            return param;
        }

        public static long GetLong(this object val)
        {
			if (val == DBNull.Value)
			{
				return -1;
			}
			else
			{
				return Convert.ToInt64(val);
			}
        }

        public static void SetString(this SqlParameter param, String val)
        {
            param.IsNullable = true;
            // Both null and "" become NULL, and GetString returns null for NULL, so an empty
            // string comes back as null.
            if (String.IsNullOrEmpty(val)) param.Value = DBNull.Value;
            else param.Value = val;
        }

        public static void SetString(SqlCommand command, String val, String paramName, SqlDbType type)
        {
            SetString(command.Parameters, val, paramName, type);
        }

        private static void SetString(SqlParameterCollection parameters, String val, String paramName, SqlDbType type)
        {
            SqlParameter param = new SqlParameter(paramName, type);
            SetString(param, val);
            parameters.Add(param);
        }

        public static string GetString(this object val)
        {
			if (DBNull.Value == val)
			{
				return null;
			}
			else
			{
				return Convert.ToString(val);
			}
        }

        /// <summary>
        /// Booleans have no sentinel: the caller chooses what NULL means. For example,
        /// GetBool(DBNull.Value, false) returns false.
        /// </summary>
        public static bool GetBool(this object val, bool dbnullReplacement)
        {
            if (DBNull.Value == val)
            {
                return dbnullReplacement;
            }
            else
            {
                return Convert.ToBoolean(val);
            }
        }

        public static void SetBool(this SqlParameter param, Boolean val)
        {
            // Never writes NULL and leaves IsNullable as it was.
            param.Value = val;
        }

        public static void SetBool(SqlCommand command, bool val, string paramName, SqlDbType type)
        {
            SetBool(command.Parameters, val, paramName, type);
        }

        private static void SetBool(SqlParameterCollection parameters, bool val, string paramName, SqlDbType type)
        {
            SqlParameter param = new SqlParameter(paramName, type);
            SetBool(param, val);
            parameters.Add(param);
        }

        public static void SetDateTime(this SqlParameter param, DateTime val)
        {
            // Only a value exactly equal to DataConstants.NullDateTime is sent as NULL. IsNullable
            // is changed only on that path.
            if (val.Equals(DataConstants.NullDateTime))
            {
                param.IsNullable = true;
                param.Value = DBNull.Value;
            }
            else
            {
                param.Value = val;
            }
        }

        public static DateTime GetDateTime(this object val)
        {
            if (DBNull.Value == val)
            {
                return DataConstants.NullDateTime;
            }
            else
            {
                return Convert.ToDateTime(val);
            }
        }

        /// <summary>
        /// Not an extension method, unlike most setters here. Guid.Empty is the NULL sentinel.
        /// </summary>
        public static void SetGuid(SqlParameter dbParam, Guid val)
        {
            if (val == Guid.Empty)
            {
                dbParam.IsNullable = true;
                dbParam.Value = DBNull.Value;
            }
            else
            {
                dbParam.Value = val;
            }
        }

        /// <summary>
        /// DBNull and any value whose text is empty both read as Guid.Empty. Other text goes to the
        /// Guid constructor, which throws FormatException when it is not in a GUID format.
        /// </summary>
        public static Guid GetGuid(object val)
        {
            if (DBNull.Value == val)
            {
                return Guid.Empty;
            }
            else if (val.ToString() == String.Empty)
            {
                return Guid.Empty;
            }
            else
            {
                return new Guid(val.ToString());
            }
        }

    }
}
