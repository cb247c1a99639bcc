/*
 * Holds the NdeEventSchedule table name and its Event_ID column.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __NdeEventSchedule
    {
        public const string TableNdeEventSchedule = "NdeEventSchedule";

        // Table Columns
        public const string ColumnEventID = "Event_ID";
    }
}
