/*
 * Holds the table, create, read, update, delete and lookup procedure names, parameters and columns
 * for maps.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Map
    {
        public const string TableMap = "Map";

        public const string SPCreateMap = "ID_MapCreate";
        public const string SPReadMap = "ID_MapRead";
        public const string SPUpdateMap = "ID_MapUpdate";
        public const string SPDeleteMap = "ID_MapDelete";
        public const string SPLookupMap = "ID_MapLookup";

        // Params
        public const string SPParamMapID = "@Map_ID";
        public const string SPParamSiteID = "@SITE_ID";
        public const string SPParamMapExtID = "@Map_Ext_ID";
        public const string SPParamFileName = "@FileName";
        public const string SPParamFullPath = "@FullPath";
        public const string SPParamMapImage = "@MapImage";
        public const string SPParamThumbnail = "@Thumbnail";
        public const string SPParamDBStore = "@DBStore";

        // Columns
        public const string ColumnMapID = "Map_ID";
        public const string ColumnFileName = "FileName";
        public const string ColumnMapImage = "MapImage";
        public const string ColumnThumbnail = "Thumbnail";
        public const string ColumnDBStore = "DBStore";
    }
}
