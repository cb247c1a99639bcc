/*
 * Holds the table name, two lookup procedure names, and the parameter and column names for display
 * states.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Display_State
    {
        public const string TableDisplayState = "Diaplay_State";

        public const string SPIconDisplayStateLookup = "ID_IconDisplayStateLookup";
        public const string SPDisplayStateLookup = "ID_DisplayStateLookup";

        public const string SPParamDisplayStateID = "@Display_State_ID";
        public const string SPParamNameSpaceID = "@NameSpace_ID";
        public const string SPParamSubTypeID = "@SubType_ID";

        public const string ColumnDisplayStateID = "Display_State_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
    }
}
