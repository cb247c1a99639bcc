/*
 * Holds the stored procedure name ID_Command_113, its @SCP_ID parameter and the column names that
 * link an input to a monitor point, with its index, log function code, mode and entry and exit
 * delays.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_113
{
    public const string SPCommandMonitorPointConfiguration = "ID_Command_113";
    public const string SPParamSCPID = "@SCP_ID";
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSIOID = "SIO_ID";
    public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
    public const string ColumnInputID = "Input_ID";
    public const string ColumnMercuryInputIndex = "Mercury_Input_Index";
    /// <summary>
    /// Each record carries two IDs side by side: the input ID and index above, and the monitor
    /// point ID and index here.
    /// </summary>
    public const string ColumnMonitorPointID = "MonitorPoint_ID";
    public const string ColumnMercuryMonitorPointIndex = "Mercury_MonitorPoint_Index";
    public const string ColumnLogFunctionCodeID = "LogFunctionCode_ID";
    public const string ColumnMonitorPointModeID = "MonitorPointMode_ID";
    public const string ColumnEntryDelay = "Entry_Delay";
    public const string ColumnExitDelay = "Exit_Delay";
    public const string ColumnComputerName = "ComputerName";
}
