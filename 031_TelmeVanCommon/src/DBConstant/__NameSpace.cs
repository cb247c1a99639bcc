/*
 * Holds the table, read-procedure, parameter and column names for namespaces.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __NameSpace
    {
        public const string TableNameSpace = "NameSpace";

        public const string SPReadNameSpace = "ID_NameSpaceRead";

        /// <summary>
        /// Each of the seven parameters is its column name with an @ prefix.
        /// </summary>
        public const string SPParamNameSpaceID = "@NameSpace_ID";
        public const string SPParamUIID = "@UI_ID";
        public const string SPParamTypeName = "@TypeName";
        public const string SPParamChildName = "@ChildName";
        public const string SPParamFilterable = "@Filterable";
        public const string SPParamDragDrop = "@DragDrop";
        public const string SPParamMonitorDefault = "@MonitorDefault";

        /// <summary>
        /// NameSpace_ID is the same column string used in __Icon_State, __Map_Icon and
        /// __MonitorPointGroupPoint.
        /// </summary>
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnUIID = "UI_ID";
        public const string ColumnTypeName = "TypeName";
        public const string ColumnChildName = "ChildName";
        public const string ColumnFilterable = "Filterable";
        public const string ColumnDragDrop = "DragDrop";
        public const string ColumnMonitorDefault = "MonitorDefault";
        /// <summary>
        /// TreeType, IsCollection, IsTreeNode and IsGlobal have column constants but no parameter
        /// constant.
        /// </summary>
        public const string ColumnTreeType = "TreeType";
        public const string ColumnIsCollection = "IsCollection";
        public const string ColumnIsTreeNode = "IsTreeNode";
        public const string ColumnIsGlobal = "IsGlobal";
    }
}
