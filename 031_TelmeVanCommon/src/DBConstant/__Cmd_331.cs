/*
 * Constants for the simulated card-read procedure and its result columns.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For Simulating a Card Read
    /// </summary>
    public class __Cmd_331
    {
        public const string SPCommandSimulateCardRead = "ID_Command_331";
        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamCardFormatID = "@CardFormat_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryCardFormatIndex = "Mercury_CardFormat_Index";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnFacilityCode = "FacilityCode";
    }
}
