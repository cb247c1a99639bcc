/*
 * Holds the table, create, extension-read and delete procedure names, parameters and columns for
 * fileshare names.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __FileshareName
    {
        public const string TableFileshareName = "FileshareName";

        public const string SPCreateFileshareName = "ID_FileshareNameCreate";
        public const string SPReadFileshareNameExtension = "ID_FileshareNameExtensionRead";
        public const string SPDeleteFileshareName = "ID_FileshareNameDelete";

        // Params
        public const string SPParamFileshareNameID = "@FileshareName_ID";
        public const string SPParamFileshareID = "@Fileshare_ID";

        // Columns
        public const string ColumnFileshareNameID = "FileshareName_ID";
        /// <summary>
        /// Name_Seq and Name_ID are also columns of FileshareNameSeg, under the same strings in
        /// __FileshareNameSeg.
        /// </summary>
        public const string ColumnNameSeq = "Name_Seq";
        public const string ColumnNameID = "Name_ID";
    }
}
