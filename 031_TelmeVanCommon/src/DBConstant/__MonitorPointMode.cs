/*
 * Holds the table, parameter and key column names for monitor point modes, and the key also
 * appears in __MonitorPoint.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __MonitorPointMode
    {
        public const string TableMonitorPointMode = "MonitorPointMode";

        public const string SPParamMonitorPointModeID = "@MonitorPointMode_ID";

        public const string ColumnMonitorPointModeID = "MonitorPointMode_ID";
    }
}
