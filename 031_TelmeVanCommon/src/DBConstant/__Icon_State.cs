/*
 * Holds the table, read-procedure, parameter and column names for icon states, and each of the
 * four parameters is its column name with an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Icon_State
    {
        public const string TableIconState = "Icon_State";

        public const string SPReadIconState = "ID_IconStateRead";

        /// <summary>
        /// Display_State_ID, SubType_ID and NameSpace_ID use the same parameter strings as
        /// __Display_State.
        /// </summary>
        public const string SPParamDisplayStateID = "@Display_State_ID";
        public const string SPParamSubTypeID = "@SubType_ID";
        public const string SPParamNameSpaceID = "@NameSpace_ID";
        public const string SPParamIconID = "@Icon_ID";

        public const string ColumnDisplayStateID = "Display_State_ID";
        public const string ColumnSubTypeID = "SubType_ID";
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnIconID = "Icon_ID";
    }
}
