/*
 * Holds the table, read-procedure and column names for default video grid layouts, with no
 * parameter names.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __DefaultVideoGrid
    {
        public const string TableDefaultVideoGrid = "DefaultVideoGrid";

        /// <summary>
        /// Layout_ID is also a column of DefaultVideoGridCell and the parameter of its read
        /// procedure.
        /// </summary>
        public const string SPReadDefaultVideoGrid = "ID_DefaultVideoGridRead";

        // Table Columns
        public const string ColumnLayoutID = "Layout_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
        public const string ColumnLayoutRows = "LayoutRows";
        public const string ColumnLayoutCols = "LayoutCols";
    }
}
