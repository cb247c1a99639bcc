/*
 * Holds the table, create, read, update, delete and lookup procedure names, parameters and columns
 * for holidays.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Holiday
    {
        /// <summary>
        /// Like the other procedure names in these classes, each of these begins with ID_.
        /// </summary>
        public const string TableHoliday = "Holiday";
        public const string SPCreateHoliday = "ID_HolidayCreate";
        public const string SPReadHoliday = "ID_HolidayRead";
        public const string SPUpdateHoliday = "ID_HolidayUpdate";
        public const string SPDeleteHoliday = "ID_HolidayDelete";
        public const string SPLookupHoliday = "ID_HolidayLookup";
        
        /// <summary>
        /// The parameters cover the key, day mask, date and duration. Name, Holiday_Year,
        /// Holiday_Month and Holiday_Day have column constants but no parameter constant.
        /// </summary>
        public const string SPParamHolidayID = "@Holiday_ID";
        public const string SPParamDayMask = "@DayMask";
        public const string SPParamHolidayDate = "@Holiday_Date";
        public const string SPParamDuration = "@Duration";

        public const string ColumnHolidayID = "Holiday_ID";
        public const string ColumnName = "Name";
        public const string ColumnDayMask = "DayMask";
        public const string ColumnHolidayDate = "Holiday_Date";
        public const string ColumnDuration = "Duration";
        public const string ColumnHolidayYear = "Holiday_Year";
        public const string ColumnHolidayMonth = "Holiday_Month";
        public const string ColumnHolidayDay = "Holiday_Day";
    }
}
