/*
 * Names the time-zone configuration procedures, their @SCP_ID parameter and the interval columns
 * they return, all as compile-time string constants.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Time Zone Configuration
    /// </summary>
    public class __Cmd_1103
    {
        public const string SPCommandTimeZoneConfig = "ID_Command_1103";
        public const string SPCommandTimeZoneConfigByTimeZoneID = "ID_Command_1103_ByTimeZoneID";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnTimeZoneID = "TimeZone_ID";
        public const string ColumnMercuryTimeZoneIndex = "Mercury_TimeZone_Index";
        public const string ColumnTimeZoneModeID = "TimeZoneMode_ID";
        public const string ColumnIntervalID = "Interval_ID";
        public const string ColumnDayMask = "DayMask";
        public const string ColumnStartTime = "StartTime";
        public const string ColumnEndTime = "EndTime";
        public const string ColumnEnable = "Enable";
    }
}
