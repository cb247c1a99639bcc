/*
 * String constants naming the holiday procedure, its @SCP_ID parameter and the holiday columns it
 * returns, each used as an exact database identifier.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Holidays
    /// </summary>
    public class __Cmd_1104
    {
        public const string SPCommandHolidays = "ID_Command_1104";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnHolidayID = "Holiday_ID";
        public const string ColumnMercuryHolidayIndex = "Mercury_Holiday_Index";
        public const string ColumnDayMask = "DayMask";
        /// <summary>
        /// Holiday_Date sits beside separate Holiday_Year, Holiday_Month and Holiday_Day columns,
        /// and each of the four is a distinct name that must match its own column.
        /// </summary>
        public const string ColumnHolidayDate = "Holiday_Date";
        public const string ColumnHolidayYear = "Holiday_Year";
        public const string ColumnHolidayMonth = "Holiday_Month";
        public const string ColumnHolidayDay = "Holiday_Day";
        public const string ColumnDuration = "Duration";
    }
}
