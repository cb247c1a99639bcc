/*
 * Names the access-area control procedure, its @AccessArea_ID parameter and three result columns:
 * the SCP, the Mercury access-area index and the computer name.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Access Area Control
    /// </summary>
    public class __Cmd_322
    {
        public const string SPCommandAccessAreaControl = "ID_Command_322";
        public const string SPParamAccessAreaID = "@AccessArea_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryAccessAreaIndex = "Mercury_AccessArea_Index";
        public const string ColumnComputerName = "ComputerName";
    }
}
