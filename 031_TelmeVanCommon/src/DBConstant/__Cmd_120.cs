/*
 * Holds the stored procedure name ID_Command_120, its @SCP_ID parameter and the column names for
 * group index, point array and point count.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_120
{
    public const string SPCommandMonitorPointGroupConfiguration = "ID_Command_120";
    public const string SPParamSCPID = "@SCP_ID"; 
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnComputerName = "ComputerName";
    /// <summary>
    /// The value uses the short form "Mercury_MPG_Index", not the longer wording of the member
    /// name.
    /// </summary>
    public const string ColumnMercuryMonitorPointGroupIndex = "Mercury_MPG_Index";
    public const string ColumnMonitorPointGroupArray = "MonitorPointGroupArray";
    public const string ColumnMonitorPointGroupPointCount = "MonitorPointGroupPointCount";
}
