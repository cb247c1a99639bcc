/*
 * Holds a parameter name, SQL type and value, and turns them into a new SqlParameter each time
 * Parameter is read. All constructors chain to the three-argument one, so an omitted type is
 * Variant and an omitted value is null. Short, int and long values are passed to SqlParamHelper;
 * null becomes DBNull.Value.
 */
using System;
using System.ComponentModel;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
namespace TelmeVan.AccessUI
{
    [System.Serializable]
    public class LookupParameter
    {
        string _strParamName;
        object _objParamValue;
        System.Data.SqlDbType _paramType;
        /// <summary>
        /// A new SqlParameter is built on every read, so later changes to name, type or value show
        /// up in the next read, and edits made to a returned parameter are not kept here.
        /// </summary>
        public System.Data.SqlClient.SqlParameter Parameter
        {
            get
            {
                return this.BuildParameter();
            }
        }

        public string ParamName
        {
            get
            {
                return this._strParamName;
            }
            set
            {
                this._strParamName = value;
            }
        }

        public System.Data.SqlDbType ParamType
        {
            get
            {
                return this._paramType;
            }
            set
            {
                this._paramType = value;
            }
        }

        public object ParamValue
        {
            get
            {
                return this._objParamValue;
            }
            set
            {
                this._objParamValue = value;
            }
        }

        public LookupParameter()
            : this(String.Empty, System.Data.SqlDbType.Variant, null)
        {
        }

        public LookupParameter(string strSPParamName)
            : this(strSPParamName, System.Data.SqlDbType.Variant, null)
        {
        }

        public LookupParameter(string strSPParamName, System.Data.SqlDbType paramType)
            : this(strSPParamName, paramType, null)
        {
        }

        [Localizable(false)]
        public LookupParameter(string strSPParamName,
            System.Data.SqlDbType paramType, object objParamValue)
        {
            // Any exception is written to trace through the WriteToTrace extension and then
            // rethrown unchanged.
            try
            {
                this._strParamName = strSPParamName;
                this._paramType = paramType;
                this._objParamValue = objParamValue;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        private System.Data.SqlClient.SqlParameter BuildParameter()
        {
            // The SqlDbType given here stays on the parameter in every branch below.
            SqlParameter sqlParam = new SqlParameter(this._strParamName, this._paramType);

            // Only exact boxed short, int or long match these checks; a boxed byte such as (byte)5
            // matches none and falls through to the plain assignment at the end.
            if (this._objParamValue is short) // c# can't call implicit conversion operators on a generic type- must evaluate type individually
            {
                SqlParamHelper.SetShort(sqlParam, (short)this._objParamValue);
            }
            else if (this._objParamValue is int)
            {
                SqlParamHelper.SetInt(sqlParam, (int)this._objParamValue);
            }
            else if (this._objParamValue is long)
            {
                SqlParamHelper.SetLong(sqlParam, (long)this._objParamValue);
            }
            else if (this._objParamValue == null)
            {
                // A null value is sent as DBNull.Value with IsNullable set.
                sqlParam.IsNullable = true;
                sqlParam.Value = DBNull.Value;
            }
            else
            {
                // Strings, a DBNull already stored, and any other type are assigned as they are.
                sqlParam.Value = this._objParamValue;
            }
            return sqlParam;
        }
    }
}
