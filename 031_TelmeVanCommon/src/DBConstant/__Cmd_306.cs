/*
 * String constants for the monitor-point control procedure and for its columns; the procedure
 * takes @MonitorPoint_ID as its parameter rather than an SCP.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For MonitorPoint Control
    /// </summary>
    public class __Cmd_306
    {
        public const string SPCommandMonitorPointControl = "ID_Command_306";
        public const string SPParamMonitorPointID = "@MonitorPoint_ID";

        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnSIOID = "SIO_ID";
        /// <summary>
        /// Each database ID column is paired with a Mercury_*_Index column, for the SIO, the input
        /// and the monitor point, and the two names in a pair are separate.
        /// </summary>
        public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
        public const string ColumnInputID = "Input_ID";
        public const string ColumnMercuryInputIndex = "Mercury_Input_Index";
        public const string ColumnMonitorPointID = "MonitorPoint_ID";
        public const string ColumnMercuryMonitorPointIndex = "Mercury_MonitorPoint_Index";
        public const string ColumnMonitorPointModeID = "MonitorPointMode_ID";
        public const string ColumnLogFunctionCodeID = "LogFunctionCode_ID";
        /// <summary>
        /// Entry_Delay and Exit_Delay carry an underscore, unlike most of the column names here.
        /// </summary>
        public const string ColumnEntryDelay = "Entry_Delay";
        public const string ColumnExitDelay = "Exit_Delay";
        public const string ColumnComputerName = "ComputerName";
    }
}
