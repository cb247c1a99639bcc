/*
 * Names the SQL Server sp_columns system procedure, its table-name parameter and the result-set
 * columns read from it, so callers share one spelling of each.
 */
using System.Data;

namespace TelmeVan.Data.SqlClient.Constants
{
    public static class Sp_Columns
    {
        public const string Name = "sp_columns";

        public const string Param_TableName = "@TABLE_NAME";
        /// <summary>
        /// NVarChar because sp_columns takes its table name as an nvarchar parameter.
        /// </summary>
        public const SqlDbType ParamSqlDbType_TableName = SqlDbType.NVarChar;

        public const string Column_ColumnName = "COLUMN_NAME";
        public const string Column_TypeName = "TYPE_NAME";
        public const string Column_Length = "LENGTH";
        public const string Column_Precision = "PRECISION";
        public const string Column_Scale = "SCALE";
        public const string Column_Nullable = "NULLABLE";
        public const string Column_ColumnDef = "COLUMN_DEF";

    }
}
