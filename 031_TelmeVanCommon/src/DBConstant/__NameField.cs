/*
 * Holds the table, procedure, parameter and column names for name fields, including the result
 * columns of a fileshare name-field read.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __NameField
    {
        public const string TableNameField = "NameField";

        public const string SPReadFileshareNameField = "ID_FileshareNameFieldRead";
        public const string SPCreateNameField = "ID_NameFieldCreate";
        public const string SPDeleteNameField = "ID_NameFieldDelete";

        // Params
        public const string SPParamFileshareID = "@Fileshare_ID";
        public const string SPParamNameFieldID = "@NameField_ID";
        public const string SPParamNameTable = "@NameTable";
        public const string SPParamNameField = "@NameField";

        // Columns retrieved from ID_FileshareNameFieldRead extended procedure
        public const string ColumnFileshareID = "Fileshare_ID";
        /// <summary>
        /// The constant names carry a Fileshare prefix, but the column strings are the plain Name,
        /// Description and Directory, the same as in __Fileshare.
        /// </summary>
        public const string ColumnFileshareName = "Name";
        public const string ColumnFileshareDescription = "Description";
        public const string ColumnFileshareDirectory = "Directory";
        /// <summary>
        /// These columns repeat strings from __FileshareNameMap, __FileshareName and
        /// __FileshareNameSeg.
        /// </summary>
        public const string ColumnFileshareNameMapID = "FileshareNameMap_ID";
        public const string ColumnFileshareNameID = "FileshareName_ID";
        public const string ColumnNameSeq = "Name_Seq";
        public const string ColumnIsSeparator = "IsSeparator";
        public const string ColumnNameFieldID = "NameField_ID";
        public const string ColumnNameTable = "NameTable";
        public const string ColumnNameField = "NameField";
    }
}
