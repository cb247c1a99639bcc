/*
 * Holds the table, procedure, parameter and column names for icons placed on maps. Each row
 * carries a map key, node, namespace, subtype, SCP, position, size, label position, icon type and
 * index.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Map_Icon
    {
        public const string TableMapIcon = "Map_Icon";

        public const string SPCreateMapIcon = "ID_MapIconCreate";
        public const string SPReadMapIcon = "ID_MapIconRead";
        public const string SPUpdateMapIcon = "ID_MapIconUpdate";
        public const string SPDeleteMapIcon = "ID_MapIconDelete";
        /// <summary>
        /// Besides create, read, update and delete, a separate procedure reads map icon state.
        /// </summary>
        public const string SPReadMapIconState = "ID_MapIconStateRead";

        public const string SPParamMapIconID = "@Map_Icon_ID";
        public const string SPParamMapID = "@Map_ID";
        public const string SPParamNodeID = "@Node_ID";
        public const string SPParamNameSpaceID = "@NameSpace_ID";
        public const string SPParamSubTypeID = "@SubType_ID";
        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamXpos = "@X";
        public const string SPParamYpos = "@Y";
        public const string SPParamHeight = "@Height";
        public const string SPParamWidth = "@Width";
        public const string SPParamLabelPos = "@LabelPos";
        public const string SPParamIconType = "@IconType";
        public const string SPParamMercIndex = "@MercuryIndex";

        public const string ColumnMapIconID = "Map_Icon_ID";
        public const string ColumnMapID = "Map_ID";
        public const string ColumnNodeID = "Node_ID";
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnSubTypeID = "SubType_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnXpos = "X";
        public const string ColumnYpos = "Y";
        public const string ColumnHeight = "Height";
        public const string ColumnWidth = "Width";
        public const string ColumnLabelPosition = "LabelPosition";
        public const string ColumnIconType = "IconType";
        public const string ColumnMercuryIndex = "MercuryIndex";
    }
}
