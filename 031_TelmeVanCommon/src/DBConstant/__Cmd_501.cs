namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Elevator Control System Specification
    /// </summary>
    public class __Cmd_501
    {
        /// <summary>
        /// This class names a table as well as the stored procedure that reads from the same kind
        /// of data.
        /// </summary>
        public const string TableMERC_CMD_ELEV_ACCESS_LEVEL_SPEC = "MERC_CMD_ELEV_ACCESS_LEVEL_SPEC";

        public const string SPCommandElevatorAccessLevelSpec = "ID_Command_501";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnComputerName = "ComputerName";
        /// <summary>
        /// Both of these are capacity limits per SCP, not per-item values.
        /// </summary>
        public const string ColumnMaxElevatorAccessLevels = "MaxElevatorAccessLevels"; /*Max. number of Elevator AccessLvl numbers;*/
        public const string ColumnMaxRelaysPerAcr = "MaxRelaysPerAcr";                 /*Max. number of Relays that can be activated on a given Acr;*/
    };
}
