/*
 * Names the elevator access-level configuration procedure, its @SCP_ID parameter and four columns;
 * RelayTimeZoneArray is declared as one column name, not one name per relay.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Configuring  Elevator AccessLvl
    /// </summary>
    public class __Cmd_502
    {
        public const string SPCommandElevatorAccessLevelConfig = "ID_Command_502";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnMercuryElevAccessLevelIndex = "Mercury_ElevAccessLevel_Index";
        public const string ColumnRelayTimeZoneArray = "RelayTimeZoneArray";
    }
}
