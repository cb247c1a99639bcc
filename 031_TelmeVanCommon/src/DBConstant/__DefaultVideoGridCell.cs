/*
 * Holds the table, read-procedure, parameter and column names for the cells of default video grid
 * layouts.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __DefaultVideoGridCell
    {
        public const string TableDefaultVideoGridCell = "DefaultVideoGridCell";

        public const string SPReadDefaultVideoGridCell = "ID_DefaultVideoGridCellRead";

        // Params
        public const string SPParamLayoutID = "@Layout_ID";

        // Table Columns
        public const string ColumnLayoutID = "Layout_ID";
        public const string ColumnCell = "Cell";
        public const string ColumnRowSpan = "RowSpan";
        public const string ColumnColSpan = "ColSpan";
    }
}
