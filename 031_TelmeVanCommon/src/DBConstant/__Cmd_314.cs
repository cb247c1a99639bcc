/*
 * Names the time-zone control procedure, its @TimeZone_ID parameter and three result columns: the
 * SCP, the Mercury time-zone index and the computer name.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Time Zone Control
    /// </summary>
    public class __Cmd_314
    {
        public const string SPCommandTimeZoneControl = "ID_Command_314";
        public const string SPParamTimeZoneID = "@TimeZone_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryTimeZoneIndex = "Mercury_TimeZone_Index";
        public const string ColumnComputerName = "ComputerName";
    }
}
