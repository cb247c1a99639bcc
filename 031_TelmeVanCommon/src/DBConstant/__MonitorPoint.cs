/*
 * Holds the table, create, read, update, delete and lookup procedure names, parameters and columns
 * for monitor points, and each of the eight parameters is its column name with an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __MonitorPoint
    {
        public const string TableMonitorPoint = "MonitorPoint";

        public const string SPCreateMonitorPoint = "ID_MonitorPointCreate";
        public const string SPReadMonitorPoint = "ID_MonitorPointRead";
        public const string SPUpdateMonitorPoint = "ID_MonitorPointUpdate";
        public const string SPDeleteMonitorPoint = "ID_MonitorPointDelete";
        public const string SPLookupMonitorPoint = "ID_MonitorPointLookup";

        public const string SPParamMonitorPointID = "@MonitorPoint_ID";
        public const string SPParamInputID = "@Input_ID";
        public const string SPParamSCPID = "@SCP_ID";
        /// <summary>
        /// Mercury_MonitorPoint_Index follows the Mercury_ and _Index form also used in
        /// __InputPoint, __MonitorPointGroup and __ElevAccessLevel.
        /// </summary>
        public const string SPParamMercuryMonitorPointIndex = "@Mercury_MonitorPoint_Index";
        public const string SPParamMonitorPointModeID = "@MonitorPointMode_ID";
        public const string SPParamLogFunctionCodeID = "@LogFunctionCode_ID";
        public const string SPParamEntryDelay = "@Entry_Delay";
        public const string SPParamExitDelay = "@Exit_Delay";

        public const string ColumnMonitorPointID = "MonitorPoint_ID";
        public const string ColumnInputID = "Input_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryMonitorPointIndex = "Mercury_MonitorPoint_Index";
        public const string ColumnMonitorPointModeID = "MonitorPointMode_ID";
        public const string ColumnLogFunctionCodeID = "LogFunctionCode_ID";
        public const string ColumnEntryDelay = "Entry_Delay";
        public const string ColumnExitDelay = "Exit_Delay";
    }
}
