/*
 * Holds the table, create, read, update and delete procedure names, parameters and columns for
 * icons.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Icon
    {
        public const string TableIcon = "Icon";

        public const string SPCreateIcon = "ID_IconCreate";
        public const string SPReadIcon = "ID_IconRead";
        public const string SPUpdateIcon = "ID_IconUpdate";
        public const string SPDeleteIcon = "ID_IconDelete";

        public const string SPParamIconID = "@Icon_ID";
        public const string SPParamFileName = "@FileName";
        public const string SPParamFullPath = "@FullPath";
        public const string SPParamIconImage = "@IconImage";
        public const string SPParamThumbnail = "@Thumbnail";
        public const string SPParamDBStore = "@DBStore";
        public const string SPParamSetDefault = "@Set_Default";

        public const string ColumnIconID = "Icon_ID";
        public const string ColumnFileName = "FileName";
        public const string ColumnFullPath = "FullPath";
        public const string ColumnIconImage = "IconImage";
        public const string ColumnThumbnail = "Thumbnail";
        public const string ColumnDBStore = "DBStore";
    }
}
