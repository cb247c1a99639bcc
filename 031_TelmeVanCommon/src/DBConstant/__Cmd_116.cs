/*
 * Holds the stored procedure name ID_Command_116, its @SCP_ID parameter and the access level
 * column names, including the ACRTZArray column.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_116
{
    public const string SPCommandAccessLevelConfiguration = "ID_Command_116";
    public const string SPParamSCPID = "@SCP_ID"; 
    public const string ColumnAccessLvlID = "AccessLvl_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnMercuryAccessLevelIndex = "Mercury_AccessLevel_Index";
    public const string ColumnACRTZArray = "ACRTZArray";
    public const string ColumnComputerName = "ComputerName";
}
