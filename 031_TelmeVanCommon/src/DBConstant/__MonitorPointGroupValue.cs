/*
 * Holds the table, read-procedure, parameter and column names for monitor point group values, and
 * each parameter is its column name with an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __MonitorPointGroupValue
    {
        public const string TableMonitorPointGroupValue = "MonitorPointGroupValue";

        public const string SPReadMonitorPointGroupValue = "ID_MonitorPointGroupValueRead";

        /// <summary>
        /// Value_ID is the same string as the value column in __MonitorPointGroupPoint.
        /// </summary>
        public const string SPParamValueID = "@Value_ID";
        public const string SPParamName = "@Name";
        public const string SPParamDescription = "@Description";

        public const string ColumnValueID = "Value_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
    }
}
