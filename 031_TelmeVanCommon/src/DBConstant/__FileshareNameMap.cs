/*
 * Holds the table, create-procedure, parameter and column names for FileshareNameMap rows, whose
 * columns hold both a Fileshare_ID and a FileshareName_ID.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __FileshareNameMap
    {
        public const string TableFileshareNameMap = "FileshareNameMap";

        public const string SPCreateFileshareNameMap = "ID_FileshareNameMapCreate";

        // Params
        public const string SPParamFileshareNameMapID = "@FileshareNameMap_ID";
        public const string SPParamFileshareID = "@Fileshare_ID";
        public const string SPParamFileshareNameID = "@FileshareName_ID";

        // Columns
        public const string ColumnFileshareNameMapID = "FileshareNameMap_ID";
        /// <summary>
        /// These two columns use the same key strings as __Fileshare and __FileshareName.
        /// </summary>
        public const string ColumnFileshareID = "Fileshare_ID";
        public const string ColumnFileshareNameID = "FileshareName_ID";
    }
}
