using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;

namespace TelmeVan
{
    /// <summary>The helper objects of the application context (AppContext.One.Util).</summary>
    public class AppContextUtil
    {
        /// <summary>Sets SQL parameter values and reads column values.</summary>
        public SqlParameterUtil Param { get; } = new SqlParameterUtil();
    }

    /// <summary>SqlParamHelper's conversions, reached through the context.</summary>
    public class SqlParameterUtil
    {
        public void SetString(SqlParameter param, string val) => SqlParamHelper.SetString(param, val);

        public void SetShort(SqlParameter param, short val) => SqlParamHelper.SetShort(param, val);

        public string GetString(object val) => SqlParamHelper.GetString(val);
    }
}
