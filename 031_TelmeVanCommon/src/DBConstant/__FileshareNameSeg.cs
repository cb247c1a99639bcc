/*
 * Holds the table, create-procedure, parameter and column names for FileshareNameSeg, with each
 * parameter being its column name plus an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __FileshareNameSeg
    {
        public const string TableFileshareNameSeg = "FileshareNameSeg";

        /// <summary>
        /// The constant and the procedure are named for an Item, while the table is named
        /// FileshareNameSeg.
        /// </summary>
        public const string SPCreateFileshareNameItem = "ID_FileshareNameItemCreate";

        // Params
        public const string SPParamFileshareNameID = "@FileshareName_ID";
        public const string SPParamNameSeq = "@Name_Seq";
        public const string SPParamIsSeparator = "@IsSeparator";
        public const string SPParamNameID = "@Name_ID";

        // Columns
        public const string ColumnFileshareNameID = "FileshareName_ID";
        public const string ColumnNameSeq = "Name_Seq";
        public const string ColumnIsSeparator = "IsSeparator";
        public const string ColumnNameID = "Name_ID";
    }
}
