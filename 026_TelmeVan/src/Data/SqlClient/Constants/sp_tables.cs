/*
 * Names the SQL Server sp_tables procedure, its @TABLE_TYPE filter parameter and the TABLE_NAME
 * result column.
 */
using System.Data;

namespace TelmeVan.Data.SqlClient.Constants
{
    public static class Sp_Tables
    {
        public const string Name = "sp_tables";

        public const string Param_TableType = "@TABLE_TYPE";
        public const SqlDbType ParamSqlDbType_TableType = SqlDbType.NVarChar;

        public const string Column_TableName = "TABLE_NAME";
    }
}
