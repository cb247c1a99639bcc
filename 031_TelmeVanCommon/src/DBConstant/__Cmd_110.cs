/*
 * Holds the stored procedure name ID_Command_110, its @SCP_ID parameter and the column names for
 * the input records it handles, including index, ICVT_ID, debounce and hold time.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_110
{
    public const string SPCommandInputPointConfiguration = "ID_Command_110";
    public const string SPParamSCPID = "@SCP_ID"; 
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSIOID = "SIO_ID";
    public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
    public const string ColumnInputID = "Input_ID";
    /// <summary>
    /// __Cmd_113 declares this same Input_ID and Mercury_Input_Index pair.
    /// </summary>
    public const string ColumnMercuryInputIndex = "Mercury_Input_Index";
    public const string ColumnICVTID = "ICVT_ID";
    public const string ColumnDebounce = "Debounce";
    public const string ColumnHoldTime = "Hold_Time";
    public const string ColumnComputerName = "ComputerName";
}
