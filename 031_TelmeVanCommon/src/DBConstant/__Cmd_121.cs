/*
 * Holds the stored procedure name ID_Command_121, its @SCP_ID parameter and the access area column
 * names, covering mode, multi-occupancy, occupancy settings and flags.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_121
{
    public const string SPCommandAccessAreaConfiguration = "ID_Command_121";
    public const string SPParamSCPID = "@SCP_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnAccessAreaID = "AccessArea_ID";
    public const string ColumnMercuryAccessAreaIndex = "Mercury_AccessArea_Index";
    public const string ColumnMultiOccupancy = "Multi_Occupancy";
    public const string ColumnAccessAreaModeID = "AccessAreaMode_ID";
    /// <summary>
    /// The value is "Occupancy_Control_Enable", which is longer than the member name
    /// ColumnOccupancyControl suggests.
    /// </summary>
    public const string ColumnOccupancyControl = "Occupancy_Control_Enable";
    public const string ColumnOccupancySet = "Occupancy_Set";
    public const string ColumnOccupancyMax = "Occupancy_Max";
    public const string ColumnOccupancyUp = "Occupancy_Up";
    public const string ColumnOccupancyDown = "Occupancy_Down";
    public const string ColumnComputerName = "ComputerName";
    public const string ColumnFlags = "Flags";
}
